/*
 * Turns enum values from the Lanterex domain into readable Italian labels for display. A single
 * extension method tests the value against each known enum type in turn and returns the label from
 * that type's switch. Unlisted members and other enum types fall back to ToString.
 */
namespace Lanterex
{
    public static class Extensions
    {
        /// <summary>
        /// An extension method can be invoked on a null reference, every `is` test fails for null,
        /// and the final `value?.ToString()` then returns null. A boxed enum has exactly one
        /// runtime type, so at most one block below can match. Their order does not change the
        /// result, only how many type tests run before a match. A new enum needs another `is` block
        /// before the final return; otherwise its values reach ToString and show the raw member
        /// name.
        /// </summary>
        public static string? ToClearString(this Enum value)
        {
            // Each switch maps only selected members, and the discard arm returns ToString. A
            // member missing from the arms therefore shows as its member name. A numeric value not
            // defined in the enum, such as a TipoScadenza cast from an unused int, shows as its
            // digits.
            if (value is TipoScadenza tipoScadenza)
                return tipoScadenza switch
                {
                    TipoScadenza.IncassoCliente => "Incasso cliente",
                    TipoScadenza.IncassoFornitore => "Incasso fornitore",
                    TipoScadenza.PagamentoCliente => "Pagamento cliente",
                    TipoScadenza.PagamentoFornitore => "Pagamento fornitore",
                    _ => tipoScadenza.ToString(),
                };

            // Only NonFiscale gets a label here; every other DocumentoFiscale value is returned by
            // its member name.
            if (value is DocumentoFiscale documentoFiscale)
                return documentoFiscale switch
                {
                    DocumentoFiscale.NonFiscale => "Non fiscale",
                    _ => documentoFiscale.ToString(),
                };

            // Labels drop the prefix carried by the member name, e.g. OrdineEvaso gives "Evaso"
            // and ResoAccreditato gives "Accreditato". States from different document families can
            // therefore show short, similar text.
            if (value is StatoDocumento statoDocumento)
                return statoDocumento switch
                {
                    StatoDocumento.OrdineAnnullato => "Annullato",
                    StatoDocumento.OrdineParzialmenteEvaso => "Parzialmente evaso",
                    StatoDocumento.OrdineEvaso => "Evaso",
                    StatoDocumento.PreventivoChiuso => "Chiuso",
                    StatoDocumento.ResoAccreditato => "Accreditato",
                    StatoDocumento.DdtNonFatturare => "Non fatturare",
                    StatoDocumento.FatturaAccontoScontataInFattura => "Scontata in fattura",
                    _ => statoDocumento.ToString()
                };

            // Most labels drop the leading "Documento" of the member name, e.g.
            // DocumentoConsegnato gives "Consegnato". ServizioNonDisponibile, UtenteNonAbilitato
            // and DecorrenzaTermini are simply split into words.
            if (value is StatoSdi statoSdi)
                return statoSdi switch
                {
                    StatoSdi.DocumentoPresoInCarico => "Preso in carico",
                    StatoSdi.DocumentoInviato => "Inviato",
                    StatoSdi.ServizioNonDisponibile => "Servizio non disponibile",
                    StatoSdi.UtenteNonAbilitato => "Utente non abilitato",
                    StatoSdi.DocumentoConsegnato => "Consegnato",
                    StatoSdi.DocumentoNonConsegnato => "Non consegnato",
                    StatoSdi.DocumentoScartato => "Scartato",
                    StatoSdi.DocumentoAccettatoDalDestinatario => "Accettato dal destinatario",
                    StatoSdi.DocumentoRifiutatoDalDestinatario => "Rifiutato dal destinatario",
                    StatoSdi.DocumentoConImpossibilitàDiRecapito => "Impossibilità di recapito",
                    StatoSdi.DecorrenzaTermini => "Decorrenza termini",
                    _ => statoSdi.ToString()
                };

            // Only CartaCredito is relabeled; every other financial resource type shows its member
            // name.
            if (value is TipologiaRisorsaFinanziaria tipologiaRisorsaFinanziaria)
                return tipologiaRisorsaFinanziaria switch
                {
                    TipologiaRisorsaFinanziaria.CartaCredito => "Carta di credito",
                    _ => tipologiaRisorsaFinanziaria.ToString()
                };

            // Three CalcoloPrimaRata members get labels; any other member falls through to its
            // member name.
            if (value is CalcoloPrimaRata calcoloPrimaRata)
                return calcoloPrimaRata switch
                {
                    CalcoloPrimaRata.IvaInclusa => "Iva inclusa",
                    CalcoloPrimaRata.SoloIva => "Solo Iva",
                    CalcoloPrimaRata.SpeseIncluse => "Spese incluse",
                    _ => calcoloPrimaRata.ToString()
                };

            // DecorrenzaPrimaRata labels are the member names split into words, e.g. FineMese
            // gives "Fine mese".
            if (value is DecorrenzaPrimaRata decorrenzaPrimaRata)
                return decorrenzaPrimaRata switch
                {
                    DecorrenzaPrimaRata.DataDocumento => "Data documento",
                    DecorrenzaPrimaRata.DataIndicata => "Data indicata",
                    DecorrenzaPrimaRata.FineMese => "Fine mese",
                    _ => decorrenzaPrimaRata.ToString()
                };

            // The four listed CalcoloPrezzi members map to spaced phrases; unlisted members keep
            // their names.
            if (value is CalcoloPrezzi calcoloPrezzi)
                return calcoloPrezzi switch
                {
                    CalcoloPrezzi.CostoMedioPerArticolo => "Costo medio per articolo",
                    CalcoloPrezzi.CostoMedioPerListino => "Costo medio per listino",
                    CalcoloPrezzi.CostoUltimoPerArticolo => "Costo ultimo per articolo",
                    CalcoloPrezzi.CostoUltimoPerListino => "Costo ultimo per listino",
                    _ => calcoloPrezzi.ToString()
                };

            // The largest table. Each TipoDocumento label is returned verbatim, and many begin
            // with a TD code, so callers receive this exact text rather than the enum name. Client
            // and supplier variants of the same kind have separate arms, with the supplier label
            // set apart by extra text at its end. A member without an arm, including one added to
            // the enum later, falls back to its member name.
            if (value is TipoDocumento tipoDocumento)
                return tipoDocumento switch
                {
                    TipoDocumento.AutofatturaSplafonamento => "TD21 Autofattura per splafonamento",
                    TipoDocumento.DdtFornitore => "DDT da fornitore",
                    TipoDocumento.FatturaAccompagnatoria => "TD01 accompagnatoria",
                    TipoDocumento.FatturaAcconto => "TD02 acconto",
                    TipoDocumento.FatturaDifferita => "TD01 differita",
                    TipoDocumento.FatturaProfessionista => "TD06 professionista",
                    TipoDocumento.NotaCredito => "TD04 Nota credito",
                    TipoDocumento.NotaDebito => "TD05 Nota debito",
                    TipoDocumento.OrdineCliente => "Ordine cliente",
                    TipoDocumento.OrdineFornitore => "Ordine fornitore",
                    TipoDocumento.PreventivoFornitore => "Preventivo fornitore",
                    TipoDocumento.ResoCliente => "Reso cliente",
                    TipoDocumento.RicevutaFiscale => "TD01 Ricevuta fiscale",
                    TipoDocumento.AutofatturaRegolarizzazioneFatture => "TD20 Autofattura per regolarizzazione e integrazione (ex art.6 c.8 d.lgs. 471/97 o art.46 c.5 D.L. 331/93)",
                    TipoDocumento.AutofatturaSplafonamentoFornitore => "TD21 Autofattura per splafonamento - fonitore",
                    TipoDocumento.FatturaAccompagnatoriaFornitore => "TD01 accompagnatoria fornitore",
                    TipoDocumento.FatturaAccontoFornitore => "TD02 acconto fornitore",
                    TipoDocumento.FatturaDifferitaFornitore => "TD01 differita fornitore",
                    TipoDocumento.FatturaProfessionistaFornitore => "TD06 professionista fornitore",
                    TipoDocumento.FatturaProForma => "Pro-forma",
                    TipoDocumento.NotaCreditoFornitore => "TD04 Nota credito fornitore",
                    TipoDocumento.NotaDebitoFornitore => "TD05 Nota debito fornitore",
                    TipoDocumento.AutofatturaRegolarizzazioneFattureFornitore => "TD20 Autofattura per regolarizzazione e integrazione delle fatture (ex art.6 c.8 d.lgs. 471/97 o art.46 c.5 D.L. 331/93) - fonitore",
                    TipoDocumento.EstrazioneBeniDepositoIva => "TD22 Estrazione beni da Deposito IVA",
                    TipoDocumento.FatturaAutoconsumoOCessioniGratuite => "TD27 Fattura per autoconsumo o per cessioni gratuite senza rivalsa",
                    TipoDocumento.IntegrazioneAcquistoBeniArt17 => "TD19 Integrazione/autofattura per acquisto di beni ex art.17 c.2 DPR 633/72",
                    TipoDocumento.IntegrazioneAcquistoBeniIntracomunitari => "TD18 Integrazione per acquisto di beni intracomunitari",
                    TipoDocumento.IntegrazioneAcquistoServiziEstero => "TD17 Integrazione/autofattura per acquisto servizi estero",
                    TipoDocumento.EstrazioneBeniDepositoIvaFornitore => "TD22 Estrazione beni da Deposito IVA - fonitore",
                    TipoDocumento.IntegrazioneAcquistoBeniArt17Fornitore => "TD19 Integrazione/autofattura per acquisto di beni ex art.17 c.2 DPR 633/72 - fonitore",
                    TipoDocumento.IntegrazioneAcquistoBeniIntracomunitariFornitore => "TD18 Integrazione per acquisto di beni intracomunitari fonitore",
                    TipoDocumento.IntegrazioneAcquistoServiziEsteroFornitore => "TD17 Integrazione/autofattura per acquisto servizi estero - fonitore",
                    TipoDocumento.IntegrazioneFatturaReverseChargeInterno => "TD16 Integrazione reverse charge interno",
                    TipoDocumento.CessioniBeniAmmortizzabiliEPassaggiInterni => "TD26 Cessione di beni ammortizzabili e per passaggi interni (ex art.36 DPR 633/72)",
                    TipoDocumento.EstrazioneBeniDepositoIvaConVersamentoIva => "TD23 Estrazione beni da Deposito IVA con versamento IVA",
                    TipoDocumento.FatturaDifferitaArt21Comma4LetteraAFornitore => "TD24 differita art.21, comma 4, lett. a - fonitore",
                    TipoDocumento.FatturaDifferitaArt21Comma4LetteraBFornitore => "TD25 differita art.21, comma 4, terzo periodo lett. b - fonitore",
                    TipoDocumento.EstrazioneBeniDepositoIvaConVersamentoIvaFornitore => "TD23 Estrazione beni da Deposito IVA con versamento IVA - fonitore",
                    TipoDocumento.FatturaDifferitaArt21Comma4LetteraA => "TD24 differita art.21, comma 4, lett. a",
                    TipoDocumento.FatturaDifferitaArt21Comma4LetteraB => "TD25 differita art.21, comma 4, terzo periodo lett. b",
                    TipoDocumento.IntegrazioneFatturaReverseChargeInternoFornitore => "TD16 Integrazione reverse charge interno fonitore",
                    TipoDocumento.CessioniBeniAmmortizzabiliEPassaggiInterniFornitore => "TD26 Cessione di beni ammortizzabili e per passaggi interni (ex art.36 DPR 633/72) - fonitore",
                    TipoDocumento.FatturaAutoconsumoOCessioniGratuiteFornitore => "TD27 autoconsumo o per cessioni gratuite senza rivalsa - fonitore",
                    TipoDocumento.AcquistoSanMarinoConIva => "TD28 acquisti da San Marino con IVA (fattura cartacea)",
                    _ => tipoDocumento.ToString()
                };

            // Reached for null or for an enum type not tested above. The null-conditional call
            // yields null instead of throwing, which is why the return type is nullable.
            return value?.ToString();
        }
    }
}
