/*
 * Accounting entry header with dates, a number, enums for type, VAT sign and operation, and
 * nullable links to a VAT register, party, payment and source document. The document number is
 * split into text and numeric parts. Child lists hold the lines, VAT summaries and due dates.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex;

/// <summary>
/// Classe che rappresenta una registrazione contabile per la Prima nota.
/// Una registrazione può fare riferimento a un documento di origine
/// ed è composta da più righe
/// (vedi <see cref="RegistrazioneContabileRiga"/>).
/// </summary>
public class RegistrazioneContabile : BaseEntity
{
	#region Properties
	public DateTime Data { get; set; }

	public DateTime? DataCompetenza { get; set; }

	/// <summary>
	/// A new instance holds 0, which Range rejects, so a number of at least 1 must be assigned
	/// before validation.
	/// </summary>
	[Range(1, int.MaxValue)]
	[Column("numeroregistrazione")]
	public int Numero { get; set; }

	public TipoRegistrazioneContabile TipoRegistrazione { get; set; }

	public SegnoIva SegnoIva { get; set; }

	public TipoOperazioneContabile TipoOperazione { get; set; }

	[Column("idregistroiva")]
	[RelatedId]
	public int? RegistroIvaId { get; set; }

	[Column("idanagrafica")]
	[RelatedId]
	public int? AnagraficaId { get; set; }

	[Column("idpagamento")]
	[RelatedId]
	public int? PagamentoId { get; set; }

	[Column("iddocumento")]
	[RelatedId]
	public int? DocumentoId { get; set; }

	public Documento Documento { get; set; }

	[Column("documentodata")]
	public DateTime? DataDocumento { get; set; }

	[StringLength(40)]
	public string DocumentoNumeroParteTesto { get; set; }

	/// <summary>
	/// Null passes Range, but a present value must be 1 or more; Protocollo follows the same rule.
	/// </summary>
	[Range(1, int.MaxValue)]
	public int? DocumentoNumeroParteNumerica { get; set; }

	/// <summary>
	/// Computed by the database, so Entity Framework reads the value back and does not write the
	/// one set in code.
	/// </summary>
	[DatabaseGenerated(DatabaseGeneratedOption.Computed)]
	public string DocumentoNumero { get; set; }

	[Range(1, int.MaxValue)]
	public int? Protocollo { get; set; }

	[StringLength(60)]
	[Column("nome")]
	public string Descrizione { get; set; }

	public string Note { get; set; }

	public List<RegistrazioneContabileRiga> Righe { get; set; }

	public List<CastellettoIva> CastellettoIva { get; set; }

	public List<Scadenza> Scadenze { get; set; }
	#endregion
}
