/*
 * Records one VAT breakdown row of an accounting entry for a given VAT reason and VAT register.
 * The row holds the taxable amount, the tax, and the deductible and non-deductible parts.
 */
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex
{
    public class CastellettoIva : BaseEntity
    {
        [Column("idregistrazionecontabile")]
        [RelatedId]
        public int RegistrazioneContabileId { get; set; }
        public RegistrazioneContabile RegistrazioneContabile { get; set; }

        [Column("idcausaleiva")]
        [RelatedId]
        public int CausaleIvaId { get; set; }
        public CausaleIva CausaleIva { get; set; }

        [Column("idregistroiva")]
        [RelatedId]
        public int RegistroIvaId { get; set; }
        public decimal Imponibile { get; set; }
        public decimal Imposta { get; set; }
        public decimal Detraibile { get; set; }
        /// <summary>
        /// Stored in the nondetraibile column.
        /// </summary>
        [Column("nondetraibile")]
        public decimal Indetraibile { get; set; }
        /// <summary>
        /// Has no setter and is recomputed on every read from Imponibile plus Imposta; for example,
        /// 100 and 22 give 122.
        /// </summary>
        public decimal Totale => Imponibile + Imposta;
    }
}
