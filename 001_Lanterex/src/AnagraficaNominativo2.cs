/*
 * Second contact block of an Anagrafica, with name, role, two phones, fax, email and notes. Every
 * column name starts with nominativo2; that prefix is the only difference from
 * AnagraficaNominativo1, whose properties and limits are otherwise identical.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex
{
  public class AnagraficaNominativo2 : BaseEntity
  {
    [Display(Name = "Nome")]
    [Column("nominativo2nome")]
    [StringLength(50)]
    public string Nome { get; set; }

    [Display(Name = "Incarico")]
    [Column("nominativo2incarico")]
    [StringLength(40)]
    public string Incarico { get; set; }

    [Display(Name = "Telefono")]
    [Column("nominativo2telefono1")]
    [StringLength(25)]
    public string Telefono1 { get; set; }

    [Display(Name = "Telefono 2")]
    [Column("nominativo2telefono2")]
    [StringLength(25)]
    public string Telefono2 { get; set; }

    [Display(Name = "Fax")]
    [Column("nominativo2fax")]
    [StringLength(25)]
    public string Fax { get; set; }

    /// <summary>
    /// The email must fit in 50 characters and be a valid address format; a null value passes both
    /// checks.
    /// </summary>
    [Display(Name = "Email")]
    [Column("nominativo2email")]
    [StringLength(50)]
    [EmailAddress]
    public string EMail { get; set; }

    [Display(Name = "Note")]
    [Column("nominativo2note")]
    public string Note { get; set; }
  }
}
