/*
 * Entity holding shipment details, derived from BaseEntity, with length caps on text fields and
 * explicit column names on two properties.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex
{
    public class DatiTrasporto: BaseEntity
    {        public int? Colli { get; set; }
        /// <summary>
        /// Non-nullable, so a missing weight reads as 0, unlike the nullable Colli.
        /// </summary>
        public double Peso { get; set; }
        /// <summary>
        /// Column stores this property under "pesoum" instead of its own name.
        /// </summary>
        [StringLength(15), Column("pesoum")]
        public string PesoUnitàMisura { get; set; }
        public DateTime? DataTrasporto { get; set; }
        public int? Porto { get; set; }
        /// <summary>
        /// Also mapped to a column whose name differs from the property.
        /// </summary>
        [Column("mezzotrasporto")]
        public int? MezzoDiTrasporto { get; set; }
        [StringLength(40)]
        public string AspettoBeni { get; set; }
        [StringLength(60)]
        public string AutistaNome { get; set; }
        [StringLength(20)]
        public string AutistaTarga { get; set; }
        [StringLength(20)]
        public string AutistaPatente { get; set; }

    }
}
