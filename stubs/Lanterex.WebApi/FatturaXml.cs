// Stand-in for the real Lanterex20 web API, not the real service: the e-invoice XML (FatturaPA 1.2,
// built from and read into the library's models), its archives, style sheet and attachments, media
// file archives, and a plain play of the exchange system (SdI): an upload is recorded on the
// document's DatiSdi and delivered to the company whose Preferenze.CodiceDestinatario the invoice
// names, which receives it with its next download.
using System.Globalization;
using System.IO.Compression;
using System.Text;
using System.Xml;
using System.Xml.Linq;
using System.Xml.Xsl;

namespace Lanterex.WebApi;

public static class FatturaXml
{
    private static readonly XNamespace P = "http://ivaservizi.agenziaentrate.gov.it/docs/xsd/fatture/v1.2";
    private static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

    /// <summary>
    /// What the exchange system holds: each uploaded file, its sender and where it goes.
    /// </summary>
    private sealed record SdiFile(string IdentificativoSdi, string FileName, string Xml, string CodiceDestinatario, int Company, int DocumentoId)
    {
        public HashSet<int> DeliveredTo { get; } = new();
    }

    private static readonly List<SdiFile> Exchange = new();

    /// <summary>
    /// The files each company received (by archive upload or SdI delivery), which import may take.
    /// </summary>
    private static readonly HashSet<(int Company, string FileName)> Received = new();

    /// <summary>
    /// The e-invoice type code (TD01...) that the label of a document type starts with, if any.
    /// </summary>
    public static string Code(TipoDocumento tipo) => tipo.ToClearString() is { } label && label.StartsWith("TD") ? label[..4] : null;

    public static void Map(RouteGroupBuilder company, Db db)
    {
        var endpoint = Configuration.Endpoints[typeof(FatturaElettronicaXml)];
        company.MapPost($"{endpoint}/export", async (HttpContext c) =>
        {
            var cid = Crud.Company(c, db);
            var ids = (await AdminApi.Read<FatturaElettronicaExportOptions>(c)).DocumentoId ?? new List<int>();
            var docs = ids.Select(id => (Documento)Crud.Existing(db, cid, typeof(Documento), id)).ToList();
            if (docs.Count == 0) throw new ApiError(400, "DocumentoId is required");
            var (fileName, xml, errors) = Build(db, cid, docs);
            if (errors.Count > 0 && c.Request.Query["validationoverride"] != "true")
                return StandIn.Ok(new FatturaElettronicaExportResult { Errori = errors });
            var stored = Store(c, db, cid, fileName, xml);
            db.Record(c, cid, stored, Eventi.EventTypes.Export);
            foreach (var d in docs)
            {
                d.XmlFileName = fileName;
                db.Save(cid, new ProgressivoInvio { DocumentoId = d.Id, Progressivo = fileName[^9..^4] });
            }
            return StandIn.Ok(new FatturaElettronicaExportResult { FileName = fileName, Xml = xml, Errori = errors.Count > 0 ? errors : null });
        });

        company.MapPost($"{endpoint}/import", async (HttpContext c) =>
        {
            var cid = Crud.Company(c, db);
            var options = await AdminApi.Read<FatturaElettronicaImportOptions>(c);
            var pending = db.All<FatturaElettronicaXml>(cid).Where(x => Received.Contains((cid, x.FileName)) && !db.All<Documento>(cid).Any(d => d.XmlFileName == x.FileName)).ToList();
            return StandIn.Ok(ImportAll(c, db, cid, pending, _ => options));
        });

        company.MapPost($"{endpoint}/sdi/upload", async (HttpContext c) =>
        {
            var cid = Crud.Company(c, db);
            // An upload gets Esito OK without any check of the XML. The real exchange system
            // checks each file and can discard it with a rejection notice, which this stub never
            // produces.
            var result = new FatturaElettronicaUploadResult { Messaggi = new List<string>(), Esito = "OK" };
            foreach (var id in (await AdminApi.Read<FatturaElettronicaExportOptions>(c)).DocumentoId ?? new List<int>())
            {
                var doc = db.Find<Documento>(cid, id);
                var xml = doc?.XmlFileName == null ? null : db.All<FatturaElettronicaXml>(cid).FirstOrDefault(x => x.FileName == doc.XmlFileName);
                if (xml == null)
                {
                    result.Messaggi.Add($"Documento {id}: nessun XML esportato");
                    result.Esito = "KO";
                    continue;
                }
                var sdi = new SdiFile((Exchange.Count + 1).ToString("D10"), xml.FileName, xml.Xml,
                    XDocument.Parse(xml.Xml).Root.Element("FatturaElettronicaHeader")?.Element("DatiTrasmissione")?.Element("CodiceDestinatario")?.Value, cid, id);
                Exchange.Add(sdi);
                doc.DatiSdi = new DatiSdi { IdentificativoSdi = sdi.IdentificativoSdi, StatoSdi = StatoSdi.DocumentoInviato, DescrizioneStatoSdi = StatoSdi.DocumentoInviato.ToClearString() };
                result.Messaggi.Add($"Documento {id}: {xml.FileName} inviato, identificativo {sdi.IdentificativoSdi}");
            }
            return StandIn.Ok(result);
        });

        company.MapPost($"{endpoint}/sdi/download", (HttpContext c) =>
        {
            var cid = Crud.Company(c, db);
            var code = db.All<Preferenze>(cid).FirstOrDefault()?.CodiceDestinatario;
            if (string.IsNullOrEmpty(code))
                return StandIn.Ok(new FatturaElettronicaImportResult { Esito = "KO", Messaggi = new List<string> { "Preferenze.CodiceDestinatario is not set" } });
            // Files are matched only on the CodiceDestinatario read from the header at upload, and
            // they reach a company only when it calls this download. The real exchange system
            // pushes each file to the recipient's channel or PEC on its own. It puts a file with
            // code 0000000 and no PEC in the buyer's reserved area. Here such a file goes only to
            // a company whose own code is 0000000.
            var received = Exchange.Where(f => f.CodiceDestinatario == code && !f.DeliveredTo.Contains(cid)).ToList();
            foreach (var f in received)
            {
                f.DeliveredTo.Add(cid);
                Store(c, db, cid, f.FileName, f.Xml, true);
                var sent = db.Find<Documento>(f.Company, f.DocumentoId);
                if (sent?.DatiSdi != null) (sent.DatiSdi.StatoSdi, sent.DatiSdi.DescrizioneStatoSdi, sent.DatiSdi.DataConsegnaSdi) = (StatoSdi.DocumentoConsegnato, StatoSdi.DocumentoConsegnato.ToClearString(), DateTime.Now);
            }
            return StandIn.Ok(ImportAll(c, db, cid, received.Select(f => db.All<FatturaElettronicaXml>(cid).Last(x => x.FileName == f.FileName)).ToList(),
                x => new FatturaElettronicaImportOptions { IdentificativoSdi = received.First(f => f.FileName == x.FileName).IdentificativoSdi, DataConsegnaSdi = DateTime.Now }));
        });

        company.MapPost($"{endpoint}/stylesheet", async (HttpContext c) =>
        {
            var cid = Crud.Company(c, db);
            var data = await AdminApi.Read<FatturaElettronicaXmlStyleSheetData>(c);
            var xml = Find(db, cid, data.Id, data.FileName);
            if (!Enum.IsDefined(data.StyleSheet)) throw new ApiError(400, $"No style sheet {(int)data.StyleSheet}");
            var transform = new XslCompiledTransform();
            using (var sheet = typeof(FatturaXml).Assembly.GetManifestResourceStream($"{data.StyleSheet}.xsl")) transform.Load(XmlReader.Create(sheet));
            var html = new MemoryStream();
            using (var writer = XmlWriter.Create(html, transform.OutputSettings)) transform.Transform(XmlReader.Create(new StringReader(xml.Xml)), writer);
            return Results.Bytes(html.ToArray(), "text/html; charset=utf-8");
        });

        company.MapPost($"{endpoint}/bulk", async (HttpContext c) =>
        {
            var cid = Crud.Company(c, db);
            var file = (await c.Request.ReadFormAsync()).Files.FirstOrDefault() ?? throw new ApiError(400, "A zip file is required");
            using var zip = new ZipArchive(file.OpenReadStream());
            var names = new List<string>();
            foreach (var entry in zip.Entries.Where(e => e.Name.EndsWith(".xml", StringComparison.OrdinalIgnoreCase)))
            {
                using var reader = new StreamReader(entry.Open());
                names.Add(Store(c, db, cid, entry.Name, await reader.ReadToEndAsync(), true).FileName);
            }
            return StandIn.Ok(names);
        });
        company.MapGet($"{endpoint}/bulk", (HttpContext c) => Zip(db.All<FatturaElettronicaXml>(Crud.Company(c, db))));
        company.MapDelete($"{endpoint}/bulk", (HttpContext c) => Clear(c, db, typeof(FatturaElettronicaXml)));
        company.MapPost($"{endpoint}/archivebyfilename", async (HttpContext c) =>
        {
            var names = (await AdminApi.Read<FatturaElettronicaXmlGetAsArchiveByFileNameOptions>(c)).FileNames ?? new List<string>();
            return Zip(db.All<FatturaElettronicaXml>(Crud.Company(c, db)).Where(x => names.Contains(x.FileName)));
        });
        company.MapPost($"{endpoint}/archivebydaterange", async (HttpContext c) =>
        {
            var cid = Crud.Company(c, db);
            var o = await AdminApi.Read<FatturaElettronicaXmlGetAsArchiveByDateRangeOptions>(c);
            var ownVat = Vat(db.All<Preferenze>(cid).FirstOrDefault()?.PartitaIva);
            return Zip(db.All<FatturaElettronicaXml>(cid).Where(x =>
            {
                var root = XDocument.Parse(x.Xml).Root;
                var date = DateTime.Parse(root.Descendants("DatiGeneraliDocumento").First().Element("Data").Value, Inv);
                var ours = root.Element("FatturaElettronicaHeader").Element("CedentePrestatore").Descendants("IdCodice").FirstOrDefault()?.Value == ownVat;
                return date >= o.From.Date && date <= o.To.Date && ours == (o.ClasseDocumento == ClasseDocumento.Clienti);
            }));
        });
        company.MapGet($"{endpoint}/{{fileName}}", (HttpContext c, string fileName) =>
            Results.Bytes(Encoding.UTF8.GetBytes(Find(db, Crud.Company(c, db), null, fileName).Xml), "application/xml"));
        company.MapGet($"{endpoint}/{{fileName}}/attachments", (HttpContext c, string fileName) =>
            StandIn.Ok(XDocument.Parse(Find(db, Crud.Company(c, db), null, fileName).Xml).Root.Elements("FatturaElettronicaBody").SelectMany(body =>
            {
                var dg = body.Element("DatiGenerali").Element("DatiGeneraliDocumento");
                return body.Elements("Allegati").Select(a => new AllegatoDocumento
                {
                    Nome = (string)a.Element("NomeAttachment"), Descrizione = (string)a.Element("DescrizioneAttachment"), Formato = (string)a.Element("FormatoAttachment"),
                    DataDocumento = DateTime.Parse(dg.Element("Data").Value, Inv), NumeroDocumento = (string)dg.Element("Numero"),
                    Allegato = Convert.FromBase64String(a.Element("Attachment").Value)
                });
            }).ToList()));

        foreach (var type in new[] { typeof(ArticoloMediaFile), typeof(DocumentoMediaFile) })
        {
            company.MapGet($"{Configuration.Endpoints[type]}/bulk", (HttpContext c) => Zip(db.Set(Crud.Company(c, db), type).Values.Cast<MediaFile>()));
            company.MapDelete($"{Configuration.Endpoints[type]}/bulk", (HttpContext c) => Clear(c, db, type));
        }
    }

    private static FatturaElettronicaXml Find(Db db, int company, int? id, string fileName) =>
        db.All<FatturaElettronicaXml>(company).FirstOrDefault(x => x.Id == id || x.FileName == fileName) ?? throw new ApiError(404, $"No XML '{fileName ?? id?.ToString()}'");

    /// <summary>
    /// Stores an XML under its file name, replacing one of the same name, as received or as the
    /// company's own export.
    /// </summary>
    private static FatturaElettronicaXml Store(HttpContext c, Db db, int company, string fileName, string xml, bool received = false)
    {
        if (received) Received.Add((company, fileName));
        else Received.Remove((company, fileName));
        var old = db.All<FatturaElettronicaXml>(company).FirstOrDefault(x => x.FileName == fileName);
        var stored = (FatturaElettronicaXml)db.Save(company, new FatturaElettronicaXml { Id = old?.Id ?? 0, FileName = fileName, Xml = xml });
        db.Record(c, company, stored, old == null ? Eventi.EventTypes.Create : Eventi.EventTypes.Update);
        return stored;
    }

    private static IResult Clear(HttpContext c, Db db, Type type)
    {
        db.Set(Crud.Company(c, db), type).Clear();
        return Results.Ok();
    }

    /// <summary>
    /// A zip of XML files by name, or of media files by id (their Data is Base64, else text).
    /// </summary>
    private static IResult Zip(IEnumerable<IEntity> files)
    {
        var stream = new MemoryStream();
        using (var zip = new ZipArchive(stream, ZipArchiveMode.Create, true))
            foreach (var file in files)
            {
                var (name, text) = file is FatturaElettronicaXml x ? (x.FileName, x.Xml) : (file.Id.ToString(), ((MediaFile)file).Data ?? "");
                var bytes = file is MediaFile && Convert.TryFromBase64String(text, new byte[text.Length], out _) ? Convert.FromBase64String(text) : Encoding.UTF8.GetBytes(text);
                using var entry = zip.CreateEntry(name).Open();
                entry.Write(bytes);
            }
        return Results.Bytes(stream.ToArray(), "application/zip");
    }

    private static string Vat(string vat) => vat != null && vat.StartsWith("IT") ? vat[2..] : vat;

    private static string Amount(decimal value) => value.ToString("0.00", Inv);

    private static XElement E(string name, params object[] content) => new(name, content);

    private static XElement Opt(string name, string value) => string.IsNullOrEmpty(value) ? null : E(name, value);

    private static XElement Sede(string indirizzo, string cap, string comune, string provincia, string nazione = null) =>
        E("Sede", E("Indirizzo", indirizzo), E("CAP", cap), E("Comune", comune), Opt("Provincia", provincia), E("Nazione", nazione ?? "IT"));

    /// <summary>
    /// One file for the documents of one customer: the header from Preferenze (seller), with the
    /// values its FatturaElettronicaXmlTemplate gives where one is stored, and the Anagrafica
    /// (buyer), one body a document. Errors name each required value that is missing.
    /// </summary>
    private static (string FileName, string Xml, List<string> Errors) Build(Db db, int company, List<Documento> docs)
    {
        var errors = new List<string>();
        void Need(string value, string what) { if (string.IsNullOrWhiteSpace(value)) errors.Add($"{what} mancante"); }
        var me = db.All<Preferenze>(company).FirstOrDefault() ?? new Preferenze();
        var template = db.All<FatturaElettronicaXmlTemplate>(company).FirstOrDefault() ?? new FatturaElettronicaXmlTemplate();
        var buyer = db.Find<Anagrafica>(company, docs[0].AnagraficaId) ?? new Anagrafica();
        Need(me.PartitaIva, "Preferenze.PartitaIva");
        Need(me.RagioneSociale1, "Preferenze.RagioneSociale1");
        Need(me.SedeLegale?.Indirizzo, "Preferenze.SedeLegale.Indirizzo");
        Need(me.SedeLegale?.Cap, "Preferenze.SedeLegale.Cap");
        Need(me.SedeLegale?.Località, "Preferenze.SedeLegale.Località");
        Need(buyer.RagioneSociale1, $"Anagrafica {docs[0].AnagraficaId}: RagioneSociale1");
        Need(buyer.PartitaIva ?? buyer.CodiceFiscale, $"Anagrafica {docs[0].AnagraficaId}: PartitaIva o CodiceFiscale");
        Need(buyer.SedeLegale?.Indirizzo, $"Anagrafica {docs[0].AnagraficaId}: SedeLegale.Indirizzo");
        Need(buyer.SedeLegale?.Cap, $"Anagrafica {docs[0].AnagraficaId}: SedeLegale.Cap");
        Need(buyer.SedeLegale?.Località, $"Anagrafica {docs[0].AnagraficaId}: SedeLegale.Località");
        if (docs.Any(d => d.AnagraficaId != docs[0].AnagraficaId)) errors.Add("I documenti di un file devono avere lo stesso cessionario");

        var progressivo = (db.All<ProgressivoInvio>(company).Select(p => int.TryParse(p.Progressivo, out var n) ? n : 0).DefaultIfEmpty().Max() + 1).ToString("D5");
        var bodies = new List<XElement>();
        foreach (var d in docs)
        {
            var righe = d.Righe ?? new List<BeneServizio>();
            Need(Code(d.TipoDocumento), $"Documento {d.Id}: codice TD del tipo {d.TipoDocumento}");
            if (righe.Count == 0) errors.Add($"Documento {d.Id}: nessuna riga");
            var ivas = righe.Select((r, i) => db.Find<CausaleIva>(company, r.CausaleIvaId) ?? Missing<CausaleIva>(errors, $"Documento {d.Id}, riga {i + 1}: CausaleIva")).ToList();
            var totals = ivas.Contains(null) ? new DocumentoComputeResult { RiepiloghiIva = new() } : ComputeApi.Compute(db, company, d);
            bodies.Add(E("FatturaElettronicaBody",
                E("DatiGenerali", E("DatiGeneraliDocumento", E("TipoDocumento", Code(d.TipoDocumento)), E("Divisa", "EUR"), E("Data", d.Data.ToString("yyyy-MM-dd")),
                    E("Numero", d.Numero ?? $"{d.NumeroParteNumerica}{d.NumeroParteTesto}"), E("ImportoTotaleDocumento", Amount(totals.TotaleDocumento)))),
                E("DatiBeniServizi",
                    righe.Select((r, i) => E("DettaglioLinee", E("NumeroLinea", i + 1), E("Descrizione", r.Descrizione),
                        r.Quantità == null ? null : E("Quantita", r.Quantità.Value.ToString("0.00######", Inv)), Opt("UnitaMisura", r.UnitàMisura),
                        E("PrezzoUnitario", (r.PrezzoScontato ?? r.Prezzo ?? r.Importo ?? 0).ToString("0.00######", Inv)), E("PrezzoTotale", Amount(r.Importo ?? 0)),
                        E("AliquotaIVA", Amount(ivas[i]?.Aliquota ?? 0)), Opt("Natura", ivas[i]?.Natura))),
                    totals.RiepiloghiIva.Select(x => E("DatiRiepilogo", E("AliquotaIVA", Amount(x.Aliquota)), Opt("Natura", db.Find<CausaleIva>(company, x.CausaleIvaId).Natura),
                        E("ImponibileImporto", Amount(x.Imponibile)), E("Imposta", Amount(x.Imposta))))),
                string.IsNullOrEmpty(d.Allegato) ? null
                    : E("Allegati", E("NomeAttachment", $"Documento_{d.Id}.pdf"), E("FormatoAttachment", "PDF"), E("DescrizioneAttachment", "Documento"), E("Attachment", d.Allegato))));
        }

        var xml = new XElement(P + "FatturaElettronica", new XAttribute("versione", "FPR12"), new XAttribute(XNamespace.Xmlns + "p", P),
            E("FatturaElettronicaHeader",
                E("DatiTrasmissione", E("IdTrasmittente", E("IdPaese", template.IdTrasmittenteIdPaese ?? "IT"), E("IdCodice", me.CodiceFiscale ?? Vat(me.PartitaIva))), E("ProgressivoInvio", progressivo),
                    E("FormatoTrasmissione", "FPR12"), E("CodiceDestinatario", buyer.CodiceDestinatario ?? "0000000"), buyer.CodiceDestinatario == null ? Opt("PECDestinatario", buyer.Pec) : null),
                E("CedentePrestatore",
                    E("DatiAnagrafici", E("IdFiscaleIVA", E("IdPaese", template.CedentePrestatoreIdPaese ?? "IT"), E("IdCodice", Vat(me.PartitaIva))), Opt("CodiceFiscale", me.CodiceFiscale),
                        E("Anagrafica", E("Denominazione", me.RagioneSociale1)), E("RegimeFiscale", template.RegimeFiscale ?? "RF01")),
                    Sede(me.SedeLegale?.Indirizzo, me.SedeLegale?.Cap, me.SedeLegale?.Località, me.SedeLegale?.Provincia, template.SedeNazione)),
                E("CessionarioCommittente",
                    E("DatiAnagrafici", buyer.PartitaIva == null ? null : E("IdFiscaleIVA", E("IdPaese", "IT"), E("IdCodice", Vat(buyer.PartitaIva))), Opt("CodiceFiscale", buyer.CodiceFiscale),
                        E("Anagrafica", E("Denominazione", buyer.RagioneSociale1))),
                    Sede(buyer.SedeLegale?.Indirizzo, buyer.SedeLegale?.Cap, buyer.SedeLegale?.Località, buyer.SedeLegale?.Provincia))),
            bodies);
        return ($"IT{Vat(me.PartitaIva)}_{progressivo}.xml", $"<?xml version=\"1.0\" encoding=\"utf-8\"?>\n{xml}", errors);
    }

    private static T Missing<T>(List<string> errors, string what) where T : class
    {
        errors.Add($"{what} mancante");
        return null;
    }

    /// <summary>
    /// Turns each XML into documents (one a body), with the other party found by VAT number or
    /// added as an Anagrafica; an invoice the company issued itself is of its customers' class.
    /// </summary>
    private static FatturaElettronicaImportResult ImportAll(HttpContext c, Db db, int company, List<FatturaElettronicaXml> files, Func<FatturaElettronicaXml, FatturaElettronicaImportOptions> options)
    {
        var result = new FatturaElettronicaImportResult { Messaggi = new List<string>(), Esito = files.Count == 0 ? "KO" : "OK" };
        if (files.Count == 0) result.Messaggi.Add("Nessun file da importare");
        var ownVat = Vat(db.All<Preferenze>(company).FirstOrDefault()?.PartitaIva);
        foreach (var file in files)
        {
            var root = XDocument.Parse(file.Xml).Root;
            var header = root.Element("FatturaElettronicaHeader");
            var issued = header.Element("CedentePrestatore").Descendants("IdCodice").FirstOrDefault()?.Value == ownVat;
            var party = header.Element(issued ? "CessionarioCommittente" : "CedentePrestatore");
            var vat = party.Element("DatiAnagrafici").Element("IdFiscaleIVA")?.Element("IdCodice")?.Value;
            var cf = (string)party.Element("DatiAnagrafici").Element("CodiceFiscale");
            var anagrafica = db.All<Anagrafica>(company).FirstOrDefault(a => vat != null ? Vat(a.PartitaIva) == vat : a.CodiceFiscale == cf);
            if (anagrafica == null)
            {
                var sede = party.Element("Sede");
                anagrafica = (Anagrafica)db.Save(company, new Anagrafica
                {
                    RagioneSociale1 = party.Descendants("Denominazione").FirstOrDefault()?.Value ?? $"{party.Descendants("Nome").FirstOrDefault()?.Value} {party.Descendants("Cognome").FirstOrDefault()?.Value}".Trim(),
                    PartitaIva = vat, CodiceFiscale = cf, Cliente = issued, Fornitore = !issued, Stato = true, PersonaGiuridica = party.Descendants("Denominazione").Any(),
                    SedeLegale = new AnagraficaSedeLegale { Indirizzo = (string)sede?.Element("Indirizzo"), Cap = (string)sede?.Element("CAP"), Località = (string)sede?.Element("Comune"), Provincia = (string)sede?.Element("Provincia") }
                });
                db.Record(c, company, anagrafica, Eventi.EventTypes.Create);
                result.Messaggi.Add($"{file.FileName}: aggiunta l'anagrafica {anagrafica.RagioneSociale1}");
            }
            foreach (var body in root.Elements("FatturaElettronicaBody"))
            {
                var dg = body.Element("DatiGenerali").Element("DatiGeneraliDocumento");
                var code = (string)dg.Element("TipoDocumento");
                var numero = (string)dg.Element("Numero") ?? "";
                var digits = new string(numero.SkipWhile(ch => !char.IsDigit(ch)).TakeWhile(char.IsDigit).ToArray());
                var righe = body.Element("DatiBeniServizi").Elements("DettaglioLinee").Select(l =>
                {
                    var (aliquota, natura) = (decimal.Parse(l.Element("AliquotaIVA").Value, Inv), (string)l.Element("Natura"));
                    var iva = db.All<CausaleIva>(company).FirstOrDefault(i => i.Aliquota == aliquota && (natura == null || i.Natura == natura));
                    if (iva == null) result.Messaggi.Add($"{file.FileName}: nessuna CausaleIva con aliquota {aliquota} {natura}");
                    return new BeneServizio
                    {
                        Posizione = (int)l.Element("NumeroLinea"), Descrizione = (string)l.Element("Descrizione"), UnitàMisura = (string)l.Element("UnitaMisura"),
                        Quantità = (decimal?)l.Element("Quantita"), Prezzo = (decimal)l.Element("PrezzoUnitario"), Importo = (decimal)l.Element("PrezzoTotale"), CausaleIvaId = iva?.Id
                    };
                }).ToList();
                var o = options(file);
                var doc = new Documento
                {
                    AnagraficaId = anagrafica.Id, ClasseDocumento = issued ? ClasseDocumento.Clienti : ClasseDocumento.Fornitori,
                    TipoDocumento = Enum.GetValues<TipoDocumento>().FirstOrDefault(t => Code(t) == code && t.ToString().EndsWith("Fornitore") == !issued),
                    Data = DateTime.Parse(dg.Element("Data").Value, Inv), Numero = numero, NumeroParteNumerica = digits.Length > 0 ? int.Parse(digits) : 1,
                    NumeroParteTesto = numero == digits ? null : numero, Righe = righe, XmlFileName = file.FileName,
                    DatiSdi = new DatiSdi { IdentificativoSdi = o?.IdentificativoSdi, DataConsegnaSdi = o?.DataConsegnaSdi, StatoSdi = StatoSdi.DocumentoConsegnato, DescrizioneStatoSdi = StatoSdi.DocumentoConsegnato.ToClearString() }
                };
                if (righe.All(r => r.CausaleIvaId != null)) ComputeApi.Totals(db, company, doc);
                db.Save(company, doc);
                db.Record(c, company, doc, Eventi.EventTypes.Create);
                result.DocumentoId = doc.Id;
                result.Messaggi.Add($"{file.FileName}: importato il documento {doc.Id}");
            }
        }
        return result;
    }
}
