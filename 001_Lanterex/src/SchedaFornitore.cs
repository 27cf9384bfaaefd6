/*
 * Holds a supplier's commercial profile for a registry entry. It links to payment terms, a price
 * list, an area manager, a category and a VAT reason, each by id and navigation property. It also
 * holds invoiced and unpaid totals for the current and previous year with the dates of the last
 * invoice, payment and unpaid item, a raw account code converted by Utils.ContoRawToConto, and two
 * 12-character registration codes. Compared with SchedaCliente it has no agent, credit limit or
 * discount, and it adds the area manager and registration fields.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex
{
    public class SchedaFornitore : BaseEntity
    {
        /// <summary>
        /// As in the customer profile, this id has no RelatedId and no navigation property.
        /// </summary>
        [Column("idanagrafica")]
        public int? AnagraficaId { get; set; }

        [Display(Name = "Pagamento"), Column("idpagamento"), RelatedId]
        public int? PagamentoId { get; set; }

        public Pagamento Pagamento { get; set; }

        [Display(Name = "Listino"), Column("idlistino"), RelatedId]
        public int? ListinoId { get; set; }

        public Listino Listino { get; set; }

        [Display(Name = "Capo area"), Column("idcapoarea"), RelatedId]
        public int? CapoAreaId { get; set; }

        /// <summary>
        /// The area manager is an Anagrafica record linked through CapoAreaId.
        /// </summary>
        public Anagrafica CapoArea { get; set; }

        [Display(Name = "Categoria"), Column("idcategoria"), RelatedId]
        public int? CategoriaAnagraficaId { get; set; }

        public CategoriaAnagrafica CategoriaAnagrafica { get; set; }

        [Display(Name = "Causale Iva"), Column("idcausaleiva"), RelatedId]
        public int? CausaleIvaId { get; set; }

        public CausaleIva CausaleIva { get; set; }

        /// <summary>
        /// Figures come in amount/count pairs per year; only the invoice counts map to explicitly
        /// named columns.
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

        [Display(Name = "Ultima pagamento"), Column("ultimopagamento")]
        public DateTime? DataUltimoPagamento { get; set; }

        [Display(Name = "Ultimo insoluto"), Column("ultimoinsoluto")]
        public DateTime? DataUltimoInsoluto { get; set; }

        /// <summary>
        /// Only ContoRaw is stored; Conto recomputes the converted code on every read.
        /// </summary>
        [StringLength(25), Column("conto")]
        public string ContoRaw { get; set; }

        public string Conto => Utils.ContoRawToConto(ContoRaw);

        /// <summary>
        /// Both registration codes are optional free text of up to 12 characters.
        /// </summary>
        [Display(Name = "Iscrizione ruolo"), StringLength(12)]
        public string IscrizioneRuolo { get; set; }

        [Display(Name = "Enasarco"), StringLength(12)]
        public string Enasarco { get; set; }
    }
}
