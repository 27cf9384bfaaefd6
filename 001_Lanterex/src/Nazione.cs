/*
 * Country entity with a required name of up to 40 characters, labelled "Nazione".
 */
using System.ComponentModel.DataAnnotations;

namespace Lanterex
{
    public class Nazione: BaseEntity
    {
        [Display(Name = "Nazione")]
        [StringLength(40)]
        [Required]
        public string Nome { get; set; }
    }
}
