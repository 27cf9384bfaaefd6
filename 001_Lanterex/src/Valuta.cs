/*
 * A currency with a required name, a required code of up to three characters, an exchange rate
 * with no range check, and a default flag stored in column ispredefinita.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex
{
    public class Valuta : BaseEntity
    {
        [Required, StringLength(40)]
        public string Nome { get; set; }

        [Required, StringLength(3)]
        public string Sigla { get; set; }

        public decimal Cambio { get; set; }

        [Column("ispredefinita")]
        public bool Predefinita { get; set; }
    }
}
