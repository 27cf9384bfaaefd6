/*
 * Price row tying a price list to an article, a service or both, with an amount, four discounts, a
 * markup and two commissions.
 */
namespace Lanterex;

using System.ComponentModel.DataAnnotations.Schema;

public class Prezzo : BaseEntity
{
	/// <summary>
	/// Unlike the other ids, ListinoId has no RelatedId attribute and no navigation property.
	/// </summary>
	[Column("idlistino")]
	public int? ListinoId { get; set; }

	[Column("idarticolo")]
	[RelatedId]
	public int? ArticoloId { get; set; }

	public Articolo Articolo { get; set; }

	[Column("idprestazione")]
	[RelatedId]
	public int? PrestazioneId { get; set; }
	public Prestazione Prestazione { get; set; }

	[Column("prezzo")]
	public decimal Importo { get; set; }

	public decimal Sconto1 { get; set; }
	public decimal Sconto2 { get; set; }
	public decimal Sconto3 { get; set; }
	public decimal Sconto4 { get; set; }
	public decimal Ricarico { get; set; }
	public decimal Provvigione { get; set; }
	public decimal ProvvigioneCapo { get; set; }
}
