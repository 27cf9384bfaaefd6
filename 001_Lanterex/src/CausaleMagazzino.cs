/*
 * Warehouse movement reason with a required name and a code of up to 5 characters.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex
{
    public class CausaleMagazzino : BaseEntity
    {
        [Required]
        [StringLength(40)]
        public string Nome { get; set; }

        [Required]
        [StringLength(5)]
        public string Codice { get; set; }

        /// <summary>
        /// A new reason defaults to a loading movement and to the Vendita type, so any other case
        /// has to set both explicitly.
        /// </summary>
        [Column("iscarico")]
        [Display(Description = "Indica un carico merci?")]
        public bool MovimentoDiCarico { get; set; } = true;

        [Display(Name = "Tipologia")]
        [Column("tipo")]
        public TipoCausaleMagazzino TipoCausaleMagazzino { get; set; } = TipoCausaleMagazzino.Vendita;
    }
}
