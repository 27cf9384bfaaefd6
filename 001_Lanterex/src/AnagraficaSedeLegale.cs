/*
 * Registered-office block of an Anagrafica. Unlike the other blocks, it has no Column attributes,
 * so each property maps under its own name.
 */
using System.ComponentModel.DataAnnotations;

namespace Lanterex
{
  public class AnagraficaSedeLegale : BaseEntity
  {
    /// <summary>
    /// Indirizzo is the only required field here, limited to 60 characters. Provincia allows at
    /// most three characters and Cap at most eight.
    /// </summary>
    [Display(Name = "Indirizzo")]
    [Required]
    [StringLength(60)]
    public string Indirizzo { get; set; }

    [Display(Name = "Località")]
    [StringLength(40)]
    public string Località { get; set; }

    [Display(Name = "Cap")]
    [StringLength(8)]
    public string Cap { get; set; }

    [Display(Name = "Provincia")]
    [StringLength(3)]
    public string Provincia { get; set; }

    [Display(Name = "Telefono")]
    [StringLength(25)]
    public string Telefono1 { get; set; }

    [Display(Name = "Telefono 2")]
    [StringLength(25)]
    public string Telefono2 { get; set; }

    [Display(Name = "Fax")]
    [StringLength(25)]
    public string Fax { get; set; }
  }
}
