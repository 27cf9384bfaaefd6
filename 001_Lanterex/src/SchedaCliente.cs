/*
 * Holds a customer's commercial profile for a registry entry. It links to an agent, payment terms,
 * a price list, a category and a VAT reason, each by id and navigation property. It also holds a
 * credit limit and discount, invoiced and unpaid totals and counts for the current and previous
 * year, and the dates of the last invoice, payment and unpaid item. The account code is stored
 * raw, and Conto converts it through Utils.ContoRawToConto each time it is read.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex
{
    public class SchedaCliente : BaseEntity
    {
        /// <summary>
        /// Unlike the other ids here, AnagraficaId has no RelatedId attribute and no navigation
        /// property.
        /// </summary>
        [Column("idanagrafica")]
        public int? AnagraficaId { get; set; }

        [Display(Name = "Agente"), Column("idagente"), RelatedId]
        public int? AgenteId { get; set; }

        /// <summary>
        /// The agent is itself an Anagrafica record, linked through AgenteId.
        /// </summary>
        public Anagrafica Agente { get; set; }

        [Display(Name = "Pagamento"), Column("idpagamento"), RelatedId]
        public int? PagamentoId { get; set; }

        public Pagamento Pagamento { get; set; }

        [Display(Name = "Listino"), Column("idlistino"), RelatedId]
        public int? ListinoId { get; set; }

        public Listino Listino { get; set; }

        [Display(Name = "Categoria"), Column("idcategoria"), RelatedId]
        public int? CategoriaAnagraficaId { get; set; }

        public CategoriaAnagrafica CategoriaAnagrafica { get; set; }

        [Display(Name = "Causale Iva"), Column("idcausaleiva"), RelatedId]
        public int? CausaleIvaId { get; set; }

        public CausaleIva CausaleIva { get; set; }

        /// <summary>
        /// Fido and Sconto carry no range attributes, so their sign and size are not limited by
        /// validation here.
        /// </summary>
        [Display(Name = "Fido")]
        public decimal Fido { get; set; }

        [Display(Name = "Sconto")]
        public decimal Sconto { get; set; }

        /// <summary>
        /// Each year has a pair of figures, an amount and a count. Only the invoice counts map to
        /// explicitly named columns; the other figures use default column names.
        /// </summary>
        [Display(Name = "Fatturato")]
        public decimal FatturatoAnnoCorrente { get; set; }

        [Display(Name = "Fatture"), Column("fattureannocorrente")]
        public int NumeroFattureAnnoCorrente { get; set; }

        [Display(Name = "Insoluto")]
        public decimal InsolutiAnnoCorrente { get; set; }

        [Display(Name = "Fatture insolute")]
        public int NumeroInsolutiAnnoCorrente { get; set; }

        [Display(Name = "Fatturato precedente")]
        public decimal FatturatoAnnoPrecedente { get; set; }

        [Display(Name = "Fatture precedenti"), Column("fattureannoprecedente")]
        public int NumeroFattureAnnoPrecedente { get; set; }

        [Display(Name = "Insoluto precedente")]
        public decimal InsolutiAnnoPrecedente { get; set; }

        [Display(Name = "Fatture insolute precedenti")]
        public int NumeroInsolutiAnnoPrecedente { get; set; }

        [Display(Name = "Ultima fattura"), Column("ultimafattura")]
        public DateTime? DataUltimaFattura { get; set; }

        [Display(Name = "Ultimo pagamento"), Column("ultimopagamento")]
        public DateTime? DataUltimoPagamento { get; set; }

        [Display(Name = "Ultimo insoluto"), Column("ultimoinsoluto")]
        public DateTime? DataUltimoInsoluto { get; set; }

        /// <summary>
        /// Conto is getter-only and derived from ContoRaw on every access, so only ContoRaw is set
        /// and stored.
        /// </summary>
        [StringLength(25), Column("conto")]
        public string ContoRaw { get; set; }

        public string Conto => Utils.ContoRawToConto(ContoRaw);
    }
}
