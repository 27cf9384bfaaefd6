/*
 * One row of an accounting template, linked by ModelloContabileId and to an accounting reason by
 * CausaleContabileId. It holds a required account string of up to 25 characters, an amount with
 * its TipoImporto, and a SegnoContabile sign.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex
{
    public class ModelloContabileRiga: BaseEntity
    {
        [Column("idmodello")]
        [RelatedId]
        public int ModelloContabileId { get; set; }

        [Column("idcausalecontabile")]
        [RelatedId]
        public int CausaleContabileId { get; set; }

        /// <summary>
        /// Stored in column "conto" as text, not as a reference to another entity.
        /// </summary>
        [Required]
        [StringLength(25)]
        [Column("conto")]
        public string ContoRaw { get; set; }
        
        public decimal Importo { get; set; }
        public TipoImporto TipoImporto { get; set; }
        /// <summary>
        /// Sign stored in column "segno".
        /// </summary>
        [Column("segno")]
        public SegnoContabile SegnoContabile { get; set; }
    }
}
