/*
 * Document reason that holds only a required name of up to 40 characters.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex
{
    public class CausaleDocumento : BaseEntity
    {
        [Required]
        [StringLength(40)]
        public string Nome { get; set; }                 
    }
}
