/*
 * Entity holding order reference data, derived from BaseEntity, whose text fields are capped by
 * StringLength limits.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace Lanterex
{
    public class DatiPA: BaseEntity
    {
        [StringLength(100)]
        public string CodiceCommessaConvenzionePA { get; set; }
        [StringLength(15)]
        public string CodiceCup { get; set; }
        [StringLength(15)]
        public string CodiceCig { get; set; }
        [StringLength(20)]
        public string NumeroOrdinePA { get; set; }

        /// <summary>
        /// Non-nullable, so an unset order date reads as DateTime.MinValue rather than null.
        /// </summary>
        public DateTime DataOrdinePA { get; set; }
    }
}
