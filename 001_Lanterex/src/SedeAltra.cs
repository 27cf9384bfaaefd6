/*
 * Address and contact data for an additional site: street, locality, postal code, province, two
 * phone numbers and a fax, each with a length limit.
 */
namespace Lanterex;

using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

public class SedeAltra : BaseEntity
{
    #region Properties

    [Column("sedealtraindirizzo")]
    [StringLength(60)]
    public string Indirizzo { get; set; }

    /// <summary>
    /// Both the property and its column name contain an accented letter, and mappings must match it
    /// exactly.
    /// </summary>
    [Column("sedealtralocalità")]
    [StringLength(40)]
    public string Località { get; set; }

    [Column("sedealtracap")]
    [StringLength(8)]
    public string Cap { get; set; }

    [Column("sedealtraprovincia")]
    [StringLength(3)]
    public string Provincia { get; set; }

    [Column("sedealtratelefono1")]
    [StringLength(25)]
    public string Telefono1 { get; set; }

    [Column("sedealtratelefono2")]
    [StringLength(25)]
    public string Telefono2 { get; set; }

    [Column("sedealtrafax")]
    [StringLength(25)]
    public string Fax { get; set; }
    #endregion
}
