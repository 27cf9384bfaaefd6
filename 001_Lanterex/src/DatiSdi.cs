/*
 * Entity holding an Sdi identifier, state and delivery date, derived from BaseEntity.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace Lanterex
{
    public class DatiSdi: BaseEntity
    {
        [StringLength(12)]
        public string IdentificativoSdi { get; set; }

        /// <summary>
        /// Nullable, so a record can exist before any state is known.
        /// </summary>
        [Display(Name = "Stato Sdi")]
        public StatoSdi? StatoSdi { get; set; }

        /// <summary>
        /// Unlike IdentificativoSdi, this text has no StringLength cap.
        /// </summary>
        public string DescrizioneStatoSdi { get; set; }

        [Display(Name = "Data Consegna Sdi")]
        public DateTime? DataConsegnaSdi {get;set;} 
    }
}
