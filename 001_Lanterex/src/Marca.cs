/*
 * Brand entity with a required name of at most 25 characters.
 */
using System.ComponentModel.DataAnnotations;

namespace Lanterex
{
    public class Marca: BaseEntity
    {
        [StringLength(25)]
        [Required]
        public string Nome { get; set; }
    }
}
