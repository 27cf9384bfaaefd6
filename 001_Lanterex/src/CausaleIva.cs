/*
 * Defines a VAT reason with a required code of up to 5 characters and a required name. It also
 * holds the rate, the non-deductible share, a nature code of up to 4 characters, and flags for
 * intra-community, non-taxable, split-payment and e-invoice use.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex
{
    public class CausaleIva : BaseEntity
    {
        [Required]
        [StringLength(5)]
        public string Codice { get; set; }

        [Display(Name = "Causale Iva")]
        [Required]
        [StringLength(50)]
        public string Nome { get; set; }

        public decimal Aliquota { get; set; }
        public decimal Indeducibilità { get; set; }
        [Column("isintracomunitaria")]
        public bool Intracomunitaria { get; set; }
        [Column("isnonimponibile")]
        public bool NonImponibile { get; set; }

        [StringLength(4)]
        public string Natura { get; set; }

        [Column("issplitpayment")]
        public bool SplitPayment { get; set; }
        [Column("isfatturaelettronica")]
        public bool FatturaElettronica { get; set; }
    }
}
