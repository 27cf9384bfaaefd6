/*
 * Geographic area entity holding only a required name of up to 40 characters.
 */
using System.ComponentModel.DataAnnotations;
using System.Net.Http;

namespace Lanterex
{
  public class AreaGeografica : BaseEntity
  {
    [Display(Name = "Area geografica")]
    [Required]
    [StringLength(40)]
    public string Nome { get; set; }
  }
}
