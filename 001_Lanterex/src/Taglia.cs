/*
 * A named size scale (required, up to 40 characters) with sixteen size slots, each an optional
 * label of at most five characters. The slots are separate properties rather than a collection, so
 * code that walks them must address Taglia1 through Taglia16 by name, and adding a slot means
 * adding a property.
 */
using System.ComponentModel.DataAnnotations;

namespace Lanterex
{
    public class Taglia : BaseEntity
    {
        [Required, StringLength(40)]
        public string Nome { get; set; }

        /// <summary>
        /// No slot is required, so unused slots stay null; a scale with three sizes fills Taglia1
        /// to Taglia3.
        /// </summary>
        [StringLength(5)]
        public string Taglia1 { get; set; }

        [StringLength(5)]
        public string Taglia2 { get; set; }

        [StringLength(5)]
        public string Taglia3 { get; set; }

        [StringLength(5)]
        public string Taglia4 { get; set; }

        [StringLength(5)]
        public string Taglia5 { get; set; }

        [StringLength(5)]
        public string Taglia6 { get; set; }

        [StringLength(5)]
        public string Taglia7 { get; set; }

        [StringLength(5)]
        public string Taglia8 { get; set; }

        [StringLength(5)]
        public string Taglia9 { get; set; }

        [StringLength(5)]
        public string Taglia10 { get; set; }

        [StringLength(5)]
        public string Taglia11 { get; set; }

        [StringLength(5)]
        public string Taglia12 { get; set; }

        [StringLength(5)]
        public string Taglia13 { get; set; }

        [StringLength(5)]
        public string Taglia14 { get; set; }

        [StringLength(5)]
        public string Taglia15 { get; set; }

        [StringLength(5)]
        public string Taglia16 { get; set; }
    }
}
