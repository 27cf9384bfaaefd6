/*
 * Warehouse entity with a required name of up to 60 characters and optional address, locality,
 * postcode and province fields, each with a fixed maximum length.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex
{
	public class Magazzino : BaseEntity
	{
        [Required]
		[StringLength (60)]
		public string Nome { get; set; }
        [StringLength(60)]
        public string Indirizzo { get; set; }
        [StringLength(40)]
        public string Località { get; set; }
        [StringLength(8)]
        public string Cap { get; set; }
        [StringLength(3)]
        public string Provincia { get; set; }
		/// <summary>
		/// Notes carry no length limit.
		/// </summary>
		public string Note { get; set; }
	}
}
