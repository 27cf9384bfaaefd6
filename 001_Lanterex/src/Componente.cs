/*
 * Links a composite article (column idcomposto) to one of its component articles (column
 * idcomponente) and states the quantity needed. Both sides point at Articolo.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex
{
    public class Componente : BaseEntity
    {
        [Column("idcomposto")]
        public int ArticoloId { get; set; }
        public Articolo Articolo { get; set; }

        [Column("idcomponente")]
        public int ArticoloComponenteId { get; set; }
        public Articolo ArticoloComponente { get; set; }

        [Column("quantitànecessaria")]
        public decimal QuantitaNecessaria { get; set; }
    }
}
