/*
 * Plain data holder for computing a document's totals: document-level discount percentages, a
 * fixed discount amount, pension fund, withholding, Enasarco, allowance and bonus parameters, plus
 * goods/service rows and document expenses. Each row and expense carries an amount and an optional
 * VAT reason id. Both lists start empty, so callers can add items without creating the list first.
 */
using System.Collections.Generic;

namespace Lanterex
{
    public class DocumentoComputeData
    {
        public decimal ScontoPercentuale { get; set; }
        public decimal ScontoPagamentoPercentuale { get; set; }
        public decimal ScontoIncondizionatoImporto { get; set; }
        public decimal CassaPrevidenzialePercentuale { get; set; }
        public int? CassaPrevidenzialeCausaleIvaId { get; set; }
        public bool RitenutaIncludeCassaPrevidenziale { get; set; }
        public decimal QuotaRitenutaSuImponibile { get; set; }
        public decimal RitenutaPercentuale { get; set; }
        public decimal EnasarcoImporto { get; set; }
        /// <summary>
        /// Each row also carries a RitenutaFiscale flag alongside its amount.
        /// </summary>
        public List<DocumentoComputeDataBeneServizio> Righe { get; set; } = new List<DocumentoComputeDataBeneServizio>();
        public List<DocumentoComputeDataSpesa> SpeseDocumento { get; set; } = new List<DocumentoComputeDataSpesa>();
        public decimal AbbuonoImporto { get; set; }
        public decimal BonusFiscalePercentuale { get; set; }
    }
    public class DocumentoComputeDataSpesa
    {
        public int? CausaleIvaId { get; set; }
        public decimal Importo { get; set; }
    }
    public class DocumentoComputeDataBeneServizio
    {
        public bool RitenutaFiscale { get; set; }
        public decimal Importo { get; set; }
        public int? CausaleIvaId { get; set; }
    }
}
