using System.IO.Compression;
using System.Net;
using System.Net.Http.Headers;
using System.Text;
using Xunit;

namespace Lanterex.WebApi.Tests;

/// <summary>
/// The library's document, e-invoice and figures jobs against the hosted stand-in.
/// </summary>
[Collection("stand-in")]
public class ComputingJobsTests
{
    /// <summary>
    /// Settings for company 2; calls given no settings use the fixture's defaults, which is how the
    /// SDI test moves a document between two companies.
    /// </summary>
    private static RequestSettings Supplier => StandInFixture.With(s => s.CompanyId = 2);

    /// <summary>
    /// Adds a new VAT rate with the given percentage and returns its id; every call makes another
    /// record.
    /// </summary>
    private static async Task<int> Iva(decimal aliquota, RequestSettings settings = null) =>
        (await new CausaleIvaService().Add(new CausaleIva { Codice = $"{aliquota}", Nome = $"Iva {aliquota}%", Aliquota = aliquota }, settings)).Result.Id;

    /// <summary>
    /// One-line invoice dated today with quantity 2 at half the amount, so the default 100 becomes
    /// 2 × 50; the number part 7 comes back as the attachment's document number.
    /// </summary>
    private static Documento Invoice(int anagraficaId, int ivaId, decimal importo = 100) => new()
    {
        AnagraficaId = anagraficaId, TipoDocumento = TipoDocumento.FatturaAccompagnatoria, Data = DateTime.Today, NumeroParteNumerica = 7,
        Righe = new List<BeneServizio> { new() { Descrizione = "Consulenza", Quantità = 2, Prezzo = importo / 2, Importo = importo, CausaleIvaId = ivaId } }
    };

    private static string[] Entries(byte[] zip) => new ZipArchive(new MemoryStream(zip)).Entries.Select(e => e.Name).ToArray();

    [Fact]
    public async Task Documents_ComputeTotalsAndVatSummaries_EmitNumbers()
    {
        var (iva22, iva0) = (await Iva(22), await Iva(0));
        var service = new DocumentoService();
        // 10 percent discount and 20 percent withholding; only the first row is subject to
        // withholding, and the 10 document expense is at 22 percent.
        var data = new DocumentoComputeData
        {
            ScontoPercentuale = 10, RitenutaPercentuale = 20,
            Righe = { new() { Importo = 100, CausaleIvaId = iva22, RitenutaFiscale = true }, new() { Importo = 50, CausaleIvaId = iva0 } },
            SpeseDocumento = { new() { Importo = 10, CausaleIvaId = iva22 } }
        };
        var result = (await service.Compute(data)).Result;
        // The figures fit a discount on rows but not on expenses: rows 100 and 50 become 90 and
        // 45, the 22 percent base is 90 + 10 = 100 with tax 22, the 0 percent base 45.
        Assert.Equal(new[] { (100m, 22m), (45m, 0m) }, result.RiepiloghiIva.Select(r => (r.Imponibile, r.Imposta)));
        // Then goods 90 + 45 = 135, taxable 135 + 10 = 145, exempt 45, total 145 + 22 = 167,
        // withholding 20 percent of 90 = 18, net 167 − 18 = 149.
        Assert.Equal((135m, 145m, 45m, 167m, 18m, 149m), (result.TotaleMerceScontata, result.TotaleImponibile, result.TotaleEsente, result.TotaleDocumento, result.TotaleRitenuta, result.NettoAPagare));

        // With ivaEsclusa false the amount includes tax: 122 at 22 percent splits into 100 taxable
        // and 122 total.
        var gross = (await service.Compute(new DocumentoComputeData { Righe = { new() { Importo = 122, CausaleIvaId = iva22 } } }, ivaEsclusa: false)).Result;
        Assert.Equal((100m, 122m), (gross.TotaleImponibile, gross.TotaleDocumento));

        data.Righe[1].CausaleIvaId = null;
        // A row without a rate fails validation, keyed by its indexed path.
        Assert.Contains("Righe[1].CausaleIvaId", (await service.Compute(data)).ProblemDetails.Errors.Keys);

        var documento = new Documento { ScontoPercentuale = 10, Righe = new() { new() { Importo = 100, CausaleIvaId = iva22 }, new() { Importo = 50, CausaleIvaId = iva0 } } };
        await service.Compute(documento);
        // Computing a Documento writes the VAT summary into its own fields: 100 and 50 less 10
        // percent give 90 with tax 19.8 and 45 at 0 percent.
        Assert.Equal((90m, 19.8m, iva22, 45m, iva0), (documento.Iva1Imponibile, documento.Iva1Imposta, documento.Iva1CausaleIvaId, documento.Iva2Imponibile, documento.Iva2CausaleIvaId));
        Assert.Equal(400, (await service.Compute(new Documento { Righe = new() { new() { Importo = 1, CausaleIvaId = 0 } } })).ProblemDetails.Status);

        var order = Invoice(1, iva22);
        order.TipoDocumento = TipoDocumento.OrdineCliente;
        // The same object is added twice, giving two stored orders.
        var first = (await service.Add(order)).Result;
        var second = (await service.Add(order)).Result;
        var emitted = (await service.Emit(first.Id)).Result;
        // Emission replaces the number part 7 with 1, sets Stato to OrdineEvaso and totals 100
        // plus 22 percent.
        Assert.Equal((1, "1", StatoDocumento.OrdineEvaso, 122m), (emitted.NumeroParteNumerica, emitted.Numero, emitted.Stato, emitted.TotaleDocumento));
        Assert.Equal("2", (await service.Emit(second.Id)).Result.Numero);
        // Emitting the first order again keeps number 1 and the second keeps 2, so a number once
        // given is not reassigned.
        Assert.Equal("1", (await service.Emit(first.Id)).Result.Numero);
        Assert.Equal("2", (await service.Get(second.Id)).Result.Numero);
    }

    [Fact]
    public async Task GoodsAndServices_ComputePrices()
    {
        var iva22 = await Iva(22);
        // Discounts chain: 100 less 10 percent is 90, less 5 percent is 85.5, times 3 gives 256.5;
        // 100 with 22 percent tax is 122.
        var riga = new BeneServizio { Prezzo = 100, Quantità = 3, Sconto1 = 0.1m, Sconto2 = 0.05m, CausaleIvaId = iva22 };
        await new BeneServizioService().Compute(riga);
        Assert.Equal((100m, 122m, 85.5m, 256.5m), (riga.Prezzo.Value, riga.PrezzoIvato.Value, riga.PrezzoScontato.Value, riga.Importo.Value));
        // From a tax-included price: 61 / 1.22 = 50, and one unit gives an amount of 50.
        var gross = await new BeneServizioService().Compute(new BeneServizioComputeData { IvaEsclusa = false, PrezzoIvato = 61, Quantità = 1, CausaleIvaId = iva22 });
        Assert.Equal((50m, 50m), (gross.Result.Prezzo, gross.Result.Importo));
    }

    [Fact]
    public async Task AccountingCheck_ListsUnbalancedRegistrationsOfTheYear()
    {
        var service = new RegistrazioneContabileService();
        // Adds a registration in company 2 with Numero 1 and the given debit and credit rows,
        // returning its id.
        async Task<int> Add(DateTime data, params (decimal Dare, decimal Avere)[] righe) => (await service.Add(new RegistrazioneContabile
        {
            Data = data, Numero = 1, Righe = righe.Select(r => new RegistrazioneContabileRiga { Dare = r.Dare, Avere = r.Avere }).ToList()
        }, Supplier)).Result.Id;
        // Balanced in 2023, unbalanced by 10 in 2023, without rows in 2023, and unbalanced in
        // 2022; only the second and third should be reported for 2023, in that order.
        await Add(new DateTime(2023, 3, 1), (100, 0), (0, 100));
        var unbalanced = await Add(new DateTime(2023, 4, 1), (100, 0), (0, 90));
        var empty = await Add(new DateTime(2023, 5, 1));
        await Add(new DateTime(2022, 4, 1), (100, 0));

        var results = (await service.Validate(2023, Supplier)).Result;
        Assert.Equal(new[] { unbalanced, empty }, results.Select(r => r.RegistrazioneId));
        Assert.Equal("Dare 100.00 diverso da avere 90.00", Assert.Single(results[0].Errori));
    }

    [Fact]
    public async Task MonthlyFigures_FromStoredDocumentsAndDueDates()
    {
        var service = new SituazioneService();
        // Baselines, so only the change made by this test's records is checked.
        var (fatturato, creditoDebito) = ((await service.FatturatoMensile(Supplier)).Result, (await service.CreditoDebitoMensile(Supplier)).Result);
        var year = DateTime.Today.Year;
        var stored = new List<Scadenza>();
        // Due dates on 10 February: 300 to collect and 120 to pay, both unpaid, and 500 to collect
        // marked as paid.
        foreach (var (tipo, importo, pagata) in new[] { (TipoScadenza.IncassoCliente, 300m, false), (TipoScadenza.PagamentoFornitore, 120m, false), (TipoScadenza.IncassoCliente, 500m, true) })
            stored.Add((await new ScadenzaService().Add(new Scadenza { TipoScadenza = tipo, Importo = importo, PagataManualmente = pagata, Data = new DateTime(year, 2, 10) }, Supplier)).Result);
        // Four January documents: a customer invoice of 200, a customer credit note of 50, and a
        // customer order and a supplier invoice of 999 each, which January's turnover leaves out.
        foreach (var (tipo, classe, imponibile) in new[] { (TipoDocumento.FatturaAccompagnatoria, ClasseDocumento.Clienti, 200m), (TipoDocumento.NotaCredito, ClasseDocumento.Clienti, 50m),
            (TipoDocumento.OrdineCliente, ClasseDocumento.Clienti, 999m), (TipoDocumento.FatturaAccompagnatoriaFornitore, ClasseDocumento.Fornitori, 999m) })
        {
            var d = Invoice(1, 1);
            (d.TipoDocumento, d.ClasseDocumento, d.TotaleImponibile, d.Data) = (tipo, classe, imponibile, new DateTime(year, 1, 15));
            // Each document gets a new 10 due in February plus the stored 300 due date.
            d.Scadenze = new() { new() { TipoScadenza = TipoScadenza.IncassoCliente, Importo = 10, Data = new DateTime(year, 2, 10) }, stored[0] };
            await new DocumentoService().Add(d, Supplier);
        }

        var fatturatoAfter = (await service.FatturatoMensile(Supplier)).Result;
        var creditoDebitoAfter = (await service.CreditoDebitoMensile(Supplier)).Result;
        Assert.Equal(12, fatturatoAfter.Count);
        Assert.Equal(new DateTime(year, 1, 1), fatturatoAfter[0].Periodo);
        // January turnover grows by 200 − 50 = 150.
        Assert.Equal(150m, fatturatoAfter[0].Importo - fatturato[0].Importo);
        // February credit grows by 300 + 4 × 10 = 340, with the paid 500 left out and the shared
        // 300 counted once; debit by 120; balance by 340 − 120 = 220.
        Assert.Equal((340m, 120m, 220m), (creditoDebitoAfter[1].Credito - creditoDebito[1].Credito, creditoDebitoAfter[1].Debito - creditoDebito[1].Debito, creditoDebitoAfter[1].Saldo - creditoDebito[1].Saldo));
    }

    [Fact]
    public async Task EInvoiceXml_ExportRenderArchiveImportDelete()
    {
        var iva22 = await Iva(22);
        var buyer = (await new AnagraficaService().Add(new Anagrafica { RagioneSociale1 = "Cliente XML S.r.l.", Cliente = true, PartitaIva = "01234567897" })).Result;
        var invoice = Invoice(buyer.Id, iva22);
        invoice.Allegato = Convert.ToBase64String(Encoding.UTF8.GetBytes("PDF!"));
        var doc = (await new DocumentoService().Add(invoice)).Result;
        var service = new FatturaElettronicaXmlService();
        var options = new FatturaElettronicaExportOptions { DocumentoId = new List<int> { doc.Id } };
        await new FatturaElettronicaXmlTemplateService().Add(new FatturaElettronicaXmlTemplate { RegimeFiscale = "RF19" });

        var refused = (await service.XmlExport(options)).Result;
        // The buyer has no registered office, so the export is refused with no XML and an error
        // naming SedeLegale.Indirizzo.
        Assert.False(refused.Valido);
        Assert.Null(refused.Xml);
        Assert.Contains(refused.Errori, e => e.Contains("SedeLegale.Indirizzo"));
        await service.XmlExport(options, StandInFixture.With(s => s.ValidationOverride = true));
        // With ValidationOverride set, the export goes ahead and still answers its error list.
        var export = (await service.XmlExport(options, StandInFixture.With(s => s.ValidationOverride = true))).Result;
        Assert.NotNull(export.Errori);
        var fileName = export.FileName;
        Assert.StartsWith("IT11111111115_", fileName);

        var xml = Encoding.UTF8.GetString((await service.GetAsXml(fileName)).Result);
        // 122.00 is 100 plus 22 percent; RF19 comes from the template added above.
        Assert.Contains("<ImportoTotaleDocumento>122.00</ImportoTotaleDocumento>", xml);
        Assert.Contains("<RegimeFiscale>RF19</RegimeFiscale>", xml);
        var attachment = Assert.Single((await service.GetAttachments(fileName)).Result);
        // The base64 attachment on the invoice comes back decoded, with the invoice's number part
        // 7.
        Assert.Equal(("PDF!", "7"), (Encoding.UTF8.GetString(attachment.Allegato), attachment.NumeroDocumento));
        var html = Encoding.UTF8.GetString((await service.ApplyStyleSheet(new FatturaElettronicaXmlStyleSheetData { FileName = fileName, StyleSheet = StyleSheet.Standard })).Result);
        Assert.Contains("Cliente XML S.r.l.", html);
        Assert.Contains("Consulenza", html);

        // Archives by name and by today's date range hold the file; the same range for the
        // supplier class leaves it out.
        Assert.Equal(new[] { fileName }, Entries((await service.GetManyAsArchiveByFileName(new FatturaElettronicaXmlGetAsArchiveByFileNameOptions { FileNames = new List<string> { fileName } })).Result));
        var range = new FatturaElettronicaXmlGetAsArchiveByDateRangeOptions { From = DateTime.Today, To = DateTime.Today, ClasseDocumento = ClasseDocumento.Clienti };
        Assert.Contains(fileName, Entries((await service.GetManyAsArchiveByDateRange(range)).Result));
        range.ClasseDocumento = ClasseDocumento.Fornitori;
        Assert.DoesNotContain(fileName, Entries((await service.GetManyAsArchiveByDateRange(range)).Result));
        // GetAllAsArchive writes a .zip file to disk, which is deleted afterwards.
        var all = await service.GetAllAsArchive();
        try
        {
            Assert.EndsWith(".zip", all.FileName);
            Assert.Contains(fileName, Entries(File.ReadAllBytes(all.FileName)));
        }
        finally { File.Delete(all.FileName); }

        // Builds a received archive: the exported XML with every 11111111115 replaced by
        // 33333333333, under an entry named with that code.
        var received = Path.Combine(Path.GetTempPath(), $"{Guid.NewGuid()}.zip");
        using (var zip = ZipFile.Open(received, ZipArchiveMode.Create))
        using (var writer = new StreamWriter(zip.CreateEntry("IT33333333333_00001.xml").Open()))
            writer.Write(xml.Replace("11111111115", "33333333333"));
        try { Assert.True((await service.AddManyAsArchive(received)).IsSuccess); }
        finally { File.Delete(received); }
        // The import with an SDI id stores the uploaded file as a supplier invoice with total 122;
        // without options it fails.
        var imported = (await service.XmlImport(new FatturaElettronicaImportOptions { IdentificativoSdi = "42" })).Result;
        Assert.True(imported.IsSuccess);
        Assert.Single(imported.Messaggi, m => m.Contains("importato"));
        var supplierDoc = (await new DocumentoService().Get(imported.DocumentoId.Value)).Result;
        Assert.Equal((ClasseDocumento.Fornitori, TipoDocumento.FatturaAccompagnatoriaFornitore, "42", 122m), (supplierDoc.ClasseDocumento, supplierDoc.TipoDocumento, supplierDoc.DatiSdi.IdentificativoSdi, supplierDoc.TotaleDocumento));
        Assert.False((await service.XmlImport(new FatturaElettronicaImportOptions())).Result.IsSuccess);

        Assert.True((await service.DeleteAll()).IsSuccess);
        Assert.Empty((await service.List()).Result);
        // After DeleteAll the list is empty and the old file name answers 404.
        Assert.Equal(404, (await service.GetAsXml(fileName)).ProblemDetails.Status);
    }

    [Fact]
    public async Task EInvoiceXml_FailedArchiveUpload_KeepsTheClientTimeout()
    {
        var (timeout, archive) = (RestClient.Timeout, Path.GetTempFileName());
        // The upload goes to port 1 on localhost and throws; RestClient.Timeout must read the same
        // afterwards.
        try { await Assert.ThrowsAsync<HttpRequestException>(() => new FatturaElettronicaXmlService().AddManyAsArchive(archive, StandInFixture.With(s => s.BaseAddress = new Uri("https://localhost:1/")))); }
        finally { File.Delete(archive); }
        Assert.Equal(timeout, RestClient.Timeout);
    }

    [Fact]
    public async Task FileResponse_WithoutZipContentType_IsWrittenWithoutZipExtension()
    {
        var message = new HttpResponseMessage(HttpStatusCode.OK) { Content = new ByteArrayContent(new byte[] { 1, 2 }) };
        message.Content.Headers.ContentType = new MediaTypeHeaderValue("application/octet-stream");
        // Content typed application/octet-stream is saved to a file whose name does not end in
        // .zip, with its bytes unchanged.
        var file = await ResponseHelpers.PrepareFileResponse(message);
        try { Assert.False(file.FileName.EndsWith(".zip")); Assert.Equal(new byte[] { 1, 2 }, File.ReadAllBytes(file.FileName)); }
        finally { File.Delete(file.FileName); }
    }

    [Fact]
    public async Task Sdi_UploadIsRecordedAndDeliveredToTheNamedCompany()
    {
        // A 22 percent rate is created in company 2 for the invoice and in the default company as
        // well.
        var iva = await Iva(22, Supplier);
        await Iva(22);
        // Customer in company 2 with VAT 11111111115 and a recipient code; it has a registered
        // office, so the export is valid.
        var customer = new Anagrafica
        {
            RagioneSociale1 = "Azienda demo", Cliente = true, PartitaIva = "11111111115", CodiceDestinatario = "AAAAAA1",
            SedeLegale = new AnagraficaSedeLegale { Indirizzo = "Via Roma 1", Cap = "00100", Località = "Roma" }
        };
        var customerId = (await new AnagraficaService().Add(customer, Supplier)).Result.Id;
        var documents = new DocumentoService();
        var doc = (await documents.Add(Invoice(customerId, iva), Supplier)).Result;
        var notExported = (await documents.Add(Invoice(customerId, iva), Supplier)).Result;
        var service = new FatturaElettronicaXmlService();
        Assert.True((await service.XmlExport(new FatturaElettronicaExportOptions { DocumentoId = new List<int> { doc.Id } }, Supplier)).Result.Valido);

        // Uploading sets the document's SDI state to DocumentoInviato; a document that was never
        // exported cannot be uploaded.
        var upload = (await service.SdiUpload(new FatturaElettronicaExportOptions { DocumentoId = new List<int> { doc.Id } }, Supplier)).Result;
        Assert.True(upload.IsSuccess);
        var sent = (await documents.Get(doc.Id, settings: Supplier)).Result.DatiSdi;
        Assert.Equal(StatoSdi.DocumentoInviato, sent.StatoSdi);
        Assert.False((await service.SdiUpload(new FatturaElettronicaExportOptions { DocumentoId = new List<int> { notExported.Id } }, Supplier)).Result.IsSuccess);

        // With default settings, the download brings the sent invoice into the default company as
        // a supplier document from Fornitore demo carrying the same SDI id.
        var download = (await service.SdiDownload()).Result;
        Assert.True(download.IsSuccess);
        var expand = new ExpandOptions<Documento>();
        expand.AddExpand(d => d.Anagrafica);
        var received = (await documents.Get(download.DocumentoId.Value, expand)).Result;
        Assert.Equal((ClasseDocumento.Fornitori, "Fornitore demo", sent.IdentificativoSdi), (received.ClasseDocumento, received.Anagrafica.RagioneSociale1, received.DatiSdi.IdentificativoSdi));
        // The sender's copy, read again with refresh, now shows DocumentoConsegnato; a second
        // download finds nothing.
        Assert.Equal(StatoSdi.DocumentoConsegnato, (await documents.Get(doc.Id, refresh: true, settings: Supplier)).Result.DatiSdi.StatoSdi);
        Assert.Null((await service.SdiDownload()).Result.DocumentoId);
    }

    [Fact]
    public async Task MediaFiles_AddListDeleteAndBulkArchive()
    {
        var service = new ArticoloMediaFileService();
        var data = Convert.ToBase64String(Encoding.UTF8.GetBytes("IMG"));
        // Two images for articles 1 and 2; once the first is deleted, the archive holds only the
        // other, whose content is IMG.
        var first = (await service.Add(new ArticoloMediaFile { ArticoloId = 1, FieldName = "foto", Data = data }, Supplier)).Result;
        await service.Add(new ArticoloMediaFile { ArticoloId = 2, FieldName = "foto", Data = data }, Supplier);
        Assert.True((await service.Delete(first.Id, Supplier)).IsSuccess);
        var archive = new ZipArchive(new MemoryStream((await service.GetAllAsArchive(Supplier)).Result));
        using (var reader = new StreamReader(Assert.Single(archive.Entries).Open())) Assert.Equal("IMG", reader.ReadToEnd());
        Assert.True((await service.DeleteAll(Supplier)).IsSuccess);
        Assert.Empty((await service.List(refresh: true, settings: Supplier)).Result);

        var documentFiles = new DocumentoMediaFileService();
        await documentFiles.Add(new DocumentoMediaFile { DocumentoId = 1, Data = data }, Supplier);
        Assert.Single(Entries((await documentFiles.GetAllAsArchive(Supplier)).Result));
        Assert.True((await documentFiles.DeleteAll(Supplier)).IsSuccess);
        // After DeleteAll the document files archive is still a zip, with no entries.
        Assert.Empty(Entries((await documentFiles.GetAllAsArchive(Supplier)).Result));
    }
}
