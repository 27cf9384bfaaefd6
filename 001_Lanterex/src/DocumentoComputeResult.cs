/*
 * Holds a document's computed totals as separate decimal figures: goods before and after discount,
 * taxable amount, exempt and non-exempt expenses, withholding, pension fund, Enasarco, exempt
 * amount, tax, split payment, allowances, document total, bonus and net to pay. It also holds a
 * list of per-VAT summaries. Each summary pairs gross and net taxable amounts, tax and rate with
 * the VAT reason id, code and name.
 */
using System.Collections.Generic;

namespace Lanterex
{
    public class DocumentoComputeResult
    {
        public decimal TotaleMerce { get; set; }
        public decimal TotaleMerceScontata { get; set; }
        public decimal TotaleImponibile { get; set; }
        public decimal TotaleSpeseEsenti { get; set; }
        public decimal TotaleSpeseNonEsenti { get; set; }
        public decimal TotaleSpese { get; set; }
        public decimal TotaleRitenuta { get; set; }
        public decimal TotaleCassaPrevidenziale { get; set; }
        public decimal EnasarcoImporto { get; set; }
        public decimal TotaleEsente { get; set; }
        public decimal TotaleImposta { get; set; }
        public decimal TotaleSplitPayment { get; set; }
        public decimal TotaleAbbuoni { get; set; }
        public decimal TotaleDocumento { get; set; }
        public decimal BonusFiscaleImporto { get; set; }
        public decimal NettoAPagare { get; set; }
        /// <summary>
        /// No initialiser, so this list stays null until something assigns it.
        /// </summary>
        public List<DocumentoComputeResultRiepilogoIva> RiepiloghiIva { get; set; }
    }
    public class DocumentoComputeResultRiepilogoIva
    {
        public decimal ImponibileLordo { get; set; }
        public decimal Imponibile { get; set; }
        public decimal Imposta { get; set; }
        public decimal Aliquota { get; set; }
        public int CausaleIvaId { get; set; }
        public string CausaleIvaCodice { get; set; }
        public string CausaleIvaNome { get; set; }
    }
}
