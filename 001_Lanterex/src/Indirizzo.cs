/*
 * Address entity that belongs to a registry record through AnagraficaId. It has a required first
 * company name line, an optional second line, street, required locality, postcode, province, two
 * phones, fax, e-mail and a status flag.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex
{
    public class Indirizzo: BaseEntity
    {
        [Column("idanagrafica")]
        public int AnagraficaId { get; set; }

        [Display(Name = "Ragione sociale")]
        [StringLength(60)]
        [Required]
        public string RagioneSociale1 { get; set; }
        [StringLength(60)]
        public string RagioneSociale2 { get; set; }
        /// <summary>
        /// Stored in column "indirizzo" and shown as "Indirizzo", though the property is Via.
        /// </summary>
        [Display(Name = "Indirizzo")]
        [Column("indirizzo")]
        [StringLength(60)]
        public string Via { get; set; }
        [StringLength(40)]
        [Required]
        public string Località { get; set; }
        [StringLength(8)]
        public string Cap { get; set; }
        [StringLength(3)]
        public string Provincia { get; set; }
        [StringLength(25)]
        public string Telefono1 { get; set; }
        [StringLength(25)]
        public string Telefono2 { get; set; }
        [StringLength(25)]
        public string Fax { get; set; }
        /// <summary>
        /// Must pass the EmailAddress format check and fit in 25 characters.
        /// </summary>
        [StringLength(25), EmailAddress]
        public string Email { get; set; }        
        /// <summary>
        /// Stored in the boolean column "isattivo".
        /// </summary>
        [Column("isattivo")]
        public bool Stato { get; set; }
    }
}
