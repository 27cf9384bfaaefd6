/*
 * Product category with a required name of up to 40 characters, labelled Categoria merceologica
 * for display.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex
{
    public class CategoriaMerceologica : BaseEntity
    {
        [Display(Name = "Categoria merceologica")]
        [Required]
        [StringLength(40)]
        public string Nome { get; set; }                 
    }
}
