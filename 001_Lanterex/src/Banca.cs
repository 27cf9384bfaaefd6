/*
 * Bank details block of an Anagrafica; every column name is prefixed with banca.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex
{
  public class Banca : BaseEntity
  {
    [Display(Name = "Nome")]
    [Column("bancanome")]
    [StringLength(100)]
    public string Nome { get; set; }

    /// <summary>
    /// Capped at 34 characters and also checked by the custom Iban attribute; a null value passes
    /// StringLength.
    /// </summary>
    [Display(Name = "Iban")]
    [Column("bancaiban")]
    [StringLength(34)]
    [Iban]
    public string Iban { get; set; }

    /// <summary>
    /// Abi and Cab are plain strings of up to ten characters with no format check.
    /// </summary>
    [Display(Name = "Abi")]
    [Column("bancaabi")]
    [StringLength(10)]
    public string Abi { get; set; }

    [Display(Name = "Cab")]
    [Column("bancacab")]
    [StringLength(10)]
    public string Cab { get; set; }

    [Display(Name = "Conto corrente")]
    [Column("bancacc")]
    [StringLength(20)]
    public string ContoCorrente { get; set; }

    [Display(Name = "Bic")]
    [Column("bancabic")]
    [StringLength(15)]
    public string Bic { get; set; }
  }
}
