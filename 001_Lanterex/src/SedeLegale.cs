/*
 * Address and contact data for the registered office, with the same fields and limits as SedeAltra
 * and SedeOperativa but with columns prefixed sedelegale.
 */
namespace Lanterex;

using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

public class SedeLegale : BaseEntity
{
    #region Properties

    [Column("sedelegaleindirizzo")]
    [StringLength(60)]
    public string Indirizzo { get; set; }

    [Column("sedelegalelocalità")]
    [StringLength(40)]
    public string Località { get; set; }

    /// <summary>
    /// Cap is stored as text of at most eight characters, so leading zeros are kept.
    /// </summary>
    [Column("sedelegalecap")]
    [StringLength(8)]
    public string Cap { get; set; }

    [Column("sedelegaleprovincia")]
    [StringLength(3)]
    public string Provincia { get; set; }

    [Column("sedelegaletelefono1")]
    [StringLength(25)]
    public string Telefono1 { get; set; }

    [Column("sedelegaletelefono2")]
    [StringLength(25)]
    public string Telefono2 { get; set; }

    [Column("sedelegalefax")]
    [StringLength(25)]
    public string Fax { get; set; }
    #endregion
}
