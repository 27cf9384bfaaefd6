// Stand-in for the real Lanterex20 web API, not the real service: the routes that compute from what
// is stored or sent: document totals and emission, line prices, the accounting check, monthly figures.
// Percentages (document discounts, withholding, VAT rates) are hundredths, e.g. 22; the four line
// discounts are fractions, e.g. 0.1, as BeneServizio.Sconto reads them.
namespace Lanterex.WebApi;

public static class ComputeApi
{
    public static void Map(RouteGroupBuilder company, Db db)
    {
        company.MapPost("documento/compute", async (HttpContext c) =>
        {
            var cid = Crud.Company(c, db);
            return StandIn.Ok(Compute(db, cid, await AdminApi.Read<DocumentoComputeData>(c), c.Request.Query["ivaesclusa"] != "false"));
        });

        company.MapPost("documento/{id:int}/emit", (HttpContext c, int id) =>
        {
            var cid = Crud.Company(c, db);
            var documento = (Documento)Crud.Existing(db, cid, typeof(Documento), id);
            Emit(db, cid, documento);
            db.Record(c, cid, documento, Eventi.EventTypes.Emit);
            return StandIn.Ok(documento);
        });

        company.MapPost("beneservizio/compute", async (HttpContext c) =>
        {
            var cid = Crud.Company(c, db);
            var d = await AdminApi.Read<BeneServizioComputeData>(c);
            var rate = 1 + (d.CausaleIvaId == null ? 0 : Iva(db, cid, d.CausaleIvaId, "CausaleIvaId").Aliquota) / 100;
            var decimals = db.All<Preferenze>(cid).FirstOrDefault()?.DecimaliPrezzoUnitario is int n and >= 1 and <= 5 ? n : 2;
            var prezzo = d.IvaEsclusa ? d.Prezzo : Math.Round(d.PrezzoIvato / rate, decimals);
            var scontato = Math.Round(prezzo * (1 - d.Sconto1) * (1 - d.Sconto2) * (1 - d.Sconto3) * (1 - d.Sconto4), decimals);
            return StandIn.Ok(new BeneServizioComputeResult
            {
                Prezzo = prezzo, PrezzoIvato = d.IvaEsclusa ? Math.Round(prezzo * rate, decimals) : d.PrezzoIvato,
                PrezzoScontato = scontato, Importo = Math.Round(scontato * d.Quantità - d.ScontoIncondizionato, 2)
            });
        });

        company.MapPost("registrazionecontabile/validate", (HttpContext c, int year) =>
        {
            var results = new List<RegistrazioneContabileValidationResult>();
            foreach (var r in db.All<RegistrazioneContabile>(Crud.Company(c, db)).Where(r => r.Data.Year == year).OrderBy(r => r.Data).ThenBy(r => r.Numero))
            {
                var result = new RegistrazioneContabileValidationResult { RegistrazioneId = r.Id, Data = r.Data, Numero = r.Numero };
                decimal dare = r.Righe?.Sum(x => x.Dare) ?? 0, avere = r.Righe?.Sum(x => x.Avere) ?? 0;
                if (r.Righe == null || r.Righe.Count == 0) result.Errori.Add("La registrazione non ha righe");
                if (dare != avere) result.Errori.Add($"Dare {dare:0.00} diverso da avere {avere:0.00}");
                if (result.Errori.Count > 0) results.Add(result);
            }
            return StandIn.Ok(results);
        });

        // One row a month of the current year.
        var months = () => Enumerable.Range(1, 12).Select(m => new DateTime(DateTime.Today.Year, m, 1));
        company.MapGet("situazione/creditodebitomensile", (HttpContext c) =>
        {
            // The due dates stored on their own and those a document carries, each once (by its id, if it has one).
            var cid = Crud.Company(c, db);
            var open = db.All<Scadenza>(cid).Concat(db.All<Documento>(cid).SelectMany(d => d.Scadenze ?? new())).DistinctBy(s => s.Id == 0 ? s : (object)s.Id)
                .Where(s => !s.PagataManualmente).ToList();
            decimal Sum(DateTime month, bool incasso) => open.Where(s => s.Data.Year == month.Year && s.Data.Month == month.Month &&
                (s.TipoScadenza is TipoScadenza.IncassoCliente or TipoScadenza.IncassoFornitore) == incasso).Sum(s => s.ImportoDaPagare);
            return StandIn.Ok(months().Select(m => new CreditoDebitoMensile { Periodo = m, Credito = Sum(m, true), Debito = Sum(m, false), Saldo = Sum(m, true) - Sum(m, false) }).ToList());
        });
        company.MapGet("situazione/fatturatomensile", (HttpContext c) =>
        {
            // Invoices to customers (the types with an e-invoice code), credit notes subtracted.
            var invoices = db.All<Documento>(Crud.Company(c, db)).Where(d => d.ClasseDocumento == ClasseDocumento.Clienti && FatturaXml.Code(d.TipoDocumento) != null).ToList();
            return StandIn.Ok(months().Select(m => new FatturatoMensile
            {
                Periodo = m,
                Importo = invoices.Where(d => d.Data.Year == m.Year && d.Data.Month == m.Month).Sum(d => FatturaXml.Code(d.TipoDocumento) == "TD04" ? -d.TotaleImponibile : d.TotaleImponibile)
            }).ToList());
        });
    }

    public static CausaleIva Iva(Db db, int company, int? id, string field) => db.Find<CausaleIva>(company, id)
        ?? throw new ApiError(400, "Validation failed") { Errors = new Dictionary<string, string[]> { [field] = new[] { $"No CausaleIva {id}" } } };

    /// <summary>
    /// Totals from the lines, expenses, discounts, withholding and the VAT rates of the stored
    /// CausaleIva, with one RiepilogoIva per VAT reason. Without ivaEsclusa the amounts of lines
    /// and expenses include VAT and are first brought back to their taxable part.
    /// </summary>
    public static DocumentoComputeResult Compute(Db db, int company, DocumentoComputeData d, bool ivaEsclusa = true)
    {
        if (d.Righe == null) throw new ApiError(400, "Righe is required");
        for (var i = 0; !ivaEsclusa && i < d.Righe.Count; i++)
            d.Righe[i].Importo = Math.Round(d.Righe[i].Importo / (1 + Iva(db, company, d.Righe[i].CausaleIvaId, $"Righe[{i}].CausaleIvaId").Aliquota / 100), 2);
        var buckets = new SortedDictionary<int, (decimal Lordo, decimal Netto)>();
        void Add(int? ivaId, string field, decimal lordo, decimal netto)
        {
            var id = Iva(db, company, ivaId, field).Id;
            buckets.TryGetValue(id, out var b);
            buckets[id] = (b.Lordo + lordo, b.Netto + netto);
        }
        var factor = (1 - d.ScontoPercentuale / 100) * (1 - d.ScontoPagamentoPercentuale / 100);
        var merce = d.Righe.Sum(r => r.Importo);
        // The unconditional discount is shared among the lines by their amount.
        decimal Net(DocumentoComputeDataBeneServizio r) => r.Importo * factor - (merce == 0 ? 0 : d.ScontoIncondizionatoImporto * r.Importo / merce);
        for (var i = 0; i < d.Righe.Count; i++) Add(d.Righe[i].CausaleIvaId, $"Righe[{i}].CausaleIvaId", d.Righe[i].Importo, Net(d.Righe[i]));
        var spese = d.SpeseDocumento ?? new List<DocumentoComputeDataSpesa>();
        for (var i = 0; !ivaEsclusa && i < spese.Count; i++)
            spese[i].Importo = Math.Round(spese[i].Importo / (1 + Iva(db, company, spese[i].CausaleIvaId, $"SpeseDocumento[{i}].CausaleIvaId").Aliquota / 100), 2);
        for (var i = 0; i < spese.Count; i++) Add(spese[i].CausaleIvaId, $"SpeseDocumento[{i}].CausaleIvaId", spese[i].Importo, spese[i].Importo);
        var merceScontata = Math.Round(d.Righe.Sum(Net), 2);
        var cassa = Math.Round(merceScontata * d.CassaPrevidenzialePercentuale / 100, 2);
        if (cassa != 0) Add(d.CassaPrevidenzialeCausaleIvaId, "CassaPrevidenzialeCausaleIvaId", cassa, cassa);

        var riepiloghi = buckets.Select(b =>
        {
            var iva = db.Find<CausaleIva>(company, b.Key);
            var imponibile = Math.Round(b.Value.Netto, 2);
            return new DocumentoComputeResultRiepilogoIva
            {
                CausaleIvaId = iva.Id, CausaleIvaCodice = iva.Codice, CausaleIvaNome = iva.Nome, Aliquota = iva.Aliquota,
                ImponibileLordo = Math.Round(b.Value.Lordo, 2), Imponibile = imponibile, Imposta = Math.Round(imponibile * iva.Aliquota / 100, 2)
            };
        }).ToList();
        var speseEsenti = spese.Where(s => db.Find<CausaleIva>(company, s.CausaleIvaId).Aliquota == 0).Sum(s => s.Importo);
        var baseRitenuta = d.Righe.Where(r => r.RitenutaFiscale).Sum(Net) + (d.RitenutaIncludeCassaPrevidenziale ? cassa : 0);
        var quota = d.QuotaRitenutaSuImponibile == 0 ? 1 : d.QuotaRitenutaSuImponibile / 100;
        var result = new DocumentoComputeResult
        {
            TotaleMerce = merce, TotaleMerceScontata = merceScontata, TotaleSpese = spese.Sum(s => s.Importo), TotaleSpeseEsenti = speseEsenti,
            TotaleSpeseNonEsenti = spese.Sum(s => s.Importo) - speseEsenti, TotaleCassaPrevidenziale = cassa,
            TotaleRitenuta = Math.Round(baseRitenuta * quota * d.RitenutaPercentuale / 100, 2), EnasarcoImporto = d.EnasarcoImporto,
            TotaleImponibile = riepiloghi.Sum(x => x.Imponibile), TotaleImposta = riepiloghi.Sum(x => x.Imposta),
            TotaleEsente = riepiloghi.Where(x => x.Aliquota == 0).Sum(x => x.Imponibile),
            TotaleSplitPayment = riepiloghi.Where(x => db.Find<CausaleIva>(company, x.CausaleIvaId).SplitPayment).Sum(x => x.Imposta),
            TotaleAbbuoni = d.AbbuonoImporto, RiepiloghiIva = riepiloghi
        };
        result.TotaleDocumento = result.TotaleImponibile + result.TotaleImposta;
        result.BonusFiscaleImporto = Math.Round(result.TotaleDocumento * d.BonusFiscalePercentuale / 100, 2);
        result.NettoAPagare = result.TotaleDocumento - result.TotaleRitenuta - result.EnasarcoImporto - result.TotaleSplitPayment - result.TotaleAbbuoni - result.BonusFiscaleImporto;
        return result;
    }

    /// <summary>
    /// The data of a stored document, as DocumentoService.Compute(Documento) sends it.
    /// </summary>
    public static DocumentoComputeResult Compute(Db db, int company, Documento d) => Compute(db, company, new DocumentoComputeData
    {
        ScontoPercentuale = d.ScontoPercentuale, ScontoPagamentoPercentuale = d.ScontoPagamentoPercentuale, ScontoIncondizionatoImporto = d.ScontoIncondizionatoImporto,
        CassaPrevidenzialePercentuale = d.CassaPrevidenzialePercentuale, CassaPrevidenzialeCausaleIvaId = d.CassaPrevidenzialeCausaleIvaId,
        RitenutaIncludeCassaPrevidenziale = d.RitenutaIncludeCassaPrevidenziale, QuotaRitenutaSuImponibile = d.QuotaRitenutaSuImponibile,
        RitenutaPercentuale = d.RitenutaPercentuale, EnasarcoImporto = d.EnasarcoImporto, AbbuonoImporto = d.AbbuonoImporto, BonusFiscalePercentuale = d.BonusFiscalePercentuale,
        Righe = (d.Righe ?? new()).Select(r => new DocumentoComputeDataBeneServizio { RitenutaFiscale = r.RitenutaFiscale, Importo = r.Importo ?? 0, CausaleIvaId = r.CausaleIvaId }).ToList(),
        SpeseDocumento = (d.SpeseDocumento ?? new()).Select(s => new DocumentoComputeDataSpesa { CausaleIvaId = s.CausaleIvaId, Importo = s.Importo }).ToList()
    });

    /// <summary>
    /// Emission: the next number among the emitted documents of its type and year (kept once it has
    /// one), the totals, and the state that emission gives an order, a quote or a return.
    /// </summary>
    public static void Emit(Db db, int company, Documento d)
    {
        if (d.Numero == null)
            d.NumeroParteNumerica = 1 + db.All<Documento>(company).Where(x => x.Numero != null && x.Id != d.Id && x.TipoDocumento == d.TipoDocumento && x.Data.Year == d.Data.Year)
                .Select(x => x.NumeroParteNumerica).DefaultIfEmpty().Max();
        var withYear = db.All<Preferenze>(company).FirstOrDefault()?.AggiungiAnnoInCorsoAlNumeroDocumento == true;
        d.Numero = $"{d.NumeroParteNumerica}{(string.IsNullOrEmpty(d.NumeroParteTesto) ? "" : "/" + d.NumeroParteTesto)}{(withYear ? $"/{d.Data.Year}" : "")}";
        Totals(db, company, d);
        d.Stato = d.TipoDocumento switch
        {
            TipoDocumento.OrdineCliente or TipoDocumento.OrdineFornitore => StatoDocumento.OrdineEvaso,
            TipoDocumento.PreventivoFornitore => StatoDocumento.PreventivoChiuso,
            TipoDocumento.ResoCliente => StatoDocumento.ResoAccreditato,
            _ => d.Stato
        };
    }

    public static void Totals(Db db, int company, Documento d)
    {
        var t = Compute(db, company, d);
        (d.TotaleMerce, d.TotaleMerceScontata, d.TotaleImponibile, d.TotaleImposta, d.TotaleEsente, d.TotaleSpese, d.TotaleSpeseEsenti, d.TotaleSpeseNonEsenti) =
            (t.TotaleMerce, t.TotaleMerceScontata, t.TotaleImponibile, t.TotaleImposta, t.TotaleEsente, t.TotaleSpese, t.TotaleSpeseEsenti, t.TotaleSpeseNonEsenti);
        (d.TotaleRitenuta, d.TotaleCassaPrevidenziale, d.TotaleSplitPayment, d.TotaleDocumento, d.BonusFiscaleImporto, d.NettoAPagare) =
            (t.TotaleRitenuta, t.TotaleCassaPrevidenziale, t.TotaleSplitPayment, t.TotaleDocumento, t.BonusFiscaleImporto, t.NettoAPagare);
    }
}
