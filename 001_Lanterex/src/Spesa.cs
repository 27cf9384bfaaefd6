/*
 * A named expense (required, up to 30 characters) with an amount and an optional VAT reason linked
 * through CausaleIvaId.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex
{
    public class Spesa : BaseEntity
    {
        [Column("idcausaleiva"), RelatedId]
        public int? CausaleIvaId { get; set; }
        public CausaleIva CausaleIva { get; set; }

        [Display(Name = "Spesa"), Required, StringLength(30)]
        public string Nome { get; set; }

        public decimal Importo { get; set; }
    }
}
