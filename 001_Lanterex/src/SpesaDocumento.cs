/*
 * Attaches an expense to a document with its own net amount, VAT reason and a flag stored in
 * ispagamento. Unlike Spesa, all ids here are non-nullable ints, so every row must carry a
 * document, an expense and a VAT reason.
 */
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex
{
    public class SpesaDocumento : BaseEntity
    {
        [Column("iddocumento")]
        public int DocumentoId { get; set; }

        [Column("idspesa"), RelatedId]
        public int SpesaId { get; set; }

        public Spesa Spesa { get; set; }

        [Column("idcausaleiva"), RelatedId]
        public int CausaleIvaId { get; set; }

        public CausaleIva CausaleIva { get; set; }

        /// <summary>
        /// The net amount is stored in column importonetto.
        /// </summary>
        [Column("importonetto")]
        public decimal Importo { get; set; }

        [Column("ispagamento")]
        public bool Pagamento { get; set; }
    }
}
