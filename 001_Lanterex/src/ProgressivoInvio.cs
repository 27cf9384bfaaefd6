using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex;

/// <summary>
/// Tabella che associa i progressivi con gli id dei documenti
/// </summary>
public class ProgressivoInvio : BaseEntity
{
    /// <summary>
    /// Id del documento
    /// </summary>
    [Column("iddocumento")]
    public int DocumentoId { get; set; }

    /// <summary>
    /// Required and at most 10 characters. It is stored as text, so ordering is by string.
    /// </summary>
    [Column("progressivoinvio")]
    [Required]
    [StringLength(10)]
    public string Progressivo { get; set; }
}
