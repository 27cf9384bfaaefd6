/*
 * Accounting template entity with a required code and name, a status flag in column "isattivo", an
 * optional VAT register id, and a VAT sign. It also has operation and registration types, an
 * AzionePartita value and its ModelloContabileRiga rows.
 */
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex
{
    public class ModelloContabile: BaseEntity
    {
        [Required]
        [StringLength(10)]
        public string Codice { get; set; }
        [Required]
        [StringLength(50)]
        public string Nome { get; set; }
        
        [Column("isattivo")]
        public bool Stato { get; set; }
        [Column("idregistroiva")]
        [RelatedId]
        public int? RegistroIvaId { get; set; }
        public SegnoIva SegnoIva { get; set; }

        [Column("tipooperazione")]
        public TipoOperazioneContabile TipoOperazioneContabile { get; set; }
        [Column("tiporegistrazione")]
        public TipoRegistrazioneContabile TipoRegistrazioneContabile { get; set; }

        public AzionePartita AzionePartita { get; set; }

        /// <summary>
        /// Not initialised, so Righe is null until loaded or assigned.
        /// </summary>
        public List<ModelloContabileRiga> Righe { get; set; }
    }
}
