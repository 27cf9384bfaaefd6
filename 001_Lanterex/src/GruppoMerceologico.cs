/*
 * Product group entity with a required name of up to 40 characters, labelled "Gruppo
 * merceologico".
 */
using System.ComponentModel.DataAnnotations;

namespace Lanterex
{
    public class GruppoMerceologico: BaseEntity
    {
        [Display(Name = "Gruppo merceologico")]
        [StringLength(40)]
        [Required]
        public string Nome { get; set; }
    }
}
