/*
 * Department with a non-nullable VAT causal id, so it always holds a value (0 if unset), plus a
 * number, price and discount.
 */
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex;

public class Reparto : BaseEntity
{
    #region Properties

    [Column("idcausaleiva")]
    [RelatedId]
    public int CausaleIvaId { get; set; }
    public CausaleIva CausaleIva { get; set; }

    public int Numero { get; set; }

    public decimal Prezzo { get; set; }

    public decimal Sconto { get; set; }
    #endregion
}
