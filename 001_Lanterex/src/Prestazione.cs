/*
 * Service entity with optional category, group and VAT causal links, a required name, a required
 * code of up to 30 characters, and an optional bar code.
 */
namespace Lanterex;

using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

public class Prestazione : BaseEntity
{
	[Column("idcategoria")]
	[RelatedId]
	public int? CategoriaMerceologicaId { get; set; }

	public CategoriaMerceologica CategoriaMerceologica { get; set; }

	[Column("idgruppo")]
	[RelatedId]
	public int? GruppoMerceologicoId { get; set; }
	public GruppoMerceologico GruppoMerceologico { get; set; }

	[Column("idcausaleiva")]
	[RelatedId]
	public int? CausaleIvaId { get; set; }
	public CausaleIva CausaleIva { get; set; }

	[Required]
	public string Nome { get; set; }

	[StringLength(30)]
	[Required]
	public string Codice { get; set; }

	[StringLength(128)]
	public string BarCode { get; set; }

	/// <summary>
	/// Stored in the isattivo column despite the property name Stato.
	/// </summary>
	[Column("isattivo")]
	public bool Stato { get; set; }

	public string Note { get; set; }
}
