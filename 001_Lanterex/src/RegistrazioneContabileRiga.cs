using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex;

/// <summary>
/// Classe che rappresenta una riga di una registrazione contabile.
/// Il campo RegistrazioneContabileId identifica la registrazione a cui appartiene la riga.
/// </summary>
public class RegistrazioneContabileRiga : BaseEntity
{
	#region Properties
	/// <summary>
	/// Non-nullable, so every line must belong to an entry.
	/// </summary>
	[Column("idregistrazione")]
	[RelatedId]
	public int RegistrazioneContabileId { get; set; }

	[Column("idscadenza")]
	[RelatedId]
	public int? ScadenzaId { get; set; }

	[Column("idcausalecontabile")]
	[RelatedId]
	public int? CausaleContabileId { get; set; }

	[Column("idemissione")]
	[RelatedId]
	public int? EmissioneId { get; set; }

	public TipoConto TipoConto { get; set; }

	public SezioneConto SezioneConto { get; set; }

	public int PartitaAnno { get; set; }

	public int PartitaNumero { get; set; }

	/// <summary>
	/// The column mapping crosses the names. Conto is stored in codiceconto, while ContoRaw is
	/// stored in conto.
	/// </summary>
	[Column("codiceconto")]
	[StringLength(25)]
	public string Conto { get; set; }

	[StringLength(25)]
	[Column("conto")]
	public string ContoRaw { get; set; }

	/// <summary>
	/// Capped at 121 characters.
	/// </summary>
	[StringLength(121)]
	[Column("nomeconto")]
	public string DescrizioneConto { get; set; }

	/// <summary>
	/// Debit and credit are kept as separate amounts.
	/// </summary>
	public decimal Dare { get; set; }

	public decimal Avere { get; set; }

	public string Note { get; set; }
	#endregion
}

/// <summary>
/// Risultato della validazione di una registrazione contabile.
/// </summary>
public class RegistrazioneContabileValidationResult
{
	public int RegistrazioneId { get; set; }
	public DateTime Data { get; set; }
	public int Numero { get; set; }
	/// <summary>
	/// Starts as an empty list, so errors can be added without a null check.
	/// </summary>
	public List<string> Errori { get; set; } = new List<string>();
}
