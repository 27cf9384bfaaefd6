/*
 * Address and contact data for the operating site; its fields match SedeLegale and SedeAltra, and
 * every column name starts with sedeoperativa.
 */
namespace Lanterex;

using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

public class SedeOperativa : BaseEntity
{
    #region Properties

    [Column("sedeoperativaindirizzo")]
    [StringLength(60)]
    public string Indirizzo { get; set; }

    [Column("sedeoperativalocalità")]
    [StringLength(40)]
    public string Località { get; set; }

    [Column("sedeoperativacap")]
    [StringLength(8)]
    public string Cap { get; set; }

    [Column("sedeoperativaprovincia")]
    [StringLength(3)]
    public string Provincia { get; set; }

    [Column("sedeoperativatelefono1")]
    [StringLength(25)]
    public string Telefono1 { get; set; }

    /// <summary>
    /// Telefono1, Telefono2 and Fax are free text up to 25 characters; no phone format is checked
    /// here.
    /// </summary>
    [Column("sedeoperativatelefono2")]
    [StringLength(25)]
    public string Telefono2 { get; set; }

    [Column("sedeoperativafax")]
    [StringLength(25)]
    public string Fax { get; set; }
    #endregion
}
