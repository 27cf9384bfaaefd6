/*
 * Stores a financial resource: its name, address, phone and fax numbers, two contact people, bank
 * coordinates, website and type. StringLength bounds most of the text fields. Column maps the bank
 * fields to short column names such as abi, cab, cc and cin, which match the parts
 * BankCoordinates.FromIban returns.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex
{
    public class RisorsaFinanziaria : BaseEntity
    {
        /// <summary>
        /// Nome is the only required field here; every other field may be left empty.
        /// </summary>
        [Display(Name = "Risorsa finanziaria"), Required, StringLength(60)]
        public string Nome { get; set; }

        [StringLength(60)]
        public string Indirizzo { get; set; }

        [StringLength(60)]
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

        [StringLength(60)]
        public string Contatto1Nome { get; set; }

        [StringLength(40)]
        public string Contatto1Incarico { get; set; }

        [StringLength(25)]
        public string Contatto1Telefono1 { get; set; }

        [StringLength(25)]
        public string Contatto1Telefono2 { get; set; }

        /// <summary>
        /// EmailAddress checks the format only when a value is present, so a null contact email
        /// still passes.
        /// </summary>
        [EmailAddress, StringLength(50)]
        public string Contatto1EMail { get; set; }

        [StringLength(60)]
        public string Contatto2Nome { get; set; }

        [StringLength(40)]
        public string Contatto2Incarico { get; set; }

        [StringLength(25)]
        public string Contatto2Telefono1 { get; set; }

        [StringLength(25)]
        public string Contatto2Telefono2 { get; set; }

        [EmailAddress, StringLength(50)]
        public string Contatto2EMail { get; set; }

        /// <summary>
        /// FromIban produces a 5-character ABI and CAB and a 12-character account for a standard
        /// Italian IBAN, all within these limits.
        /// </summary>
        [Column("abi"), StringLength(10)]
        public string CodiceAbi { get; set; }

        [Column("cab"), StringLength(10)]
        public string CodiceCab { get; set; }

        [Column("cc"), StringLength(20)]
        public string ContoCorrente { get; set; }

        [Column("cin"), StringLength(1)]
        public string CodiceCin { get; set; }

        [Column("cin_eur"), StringLength(2)]
        public string CodiceCinEur { get; set; }

        [Column("cin_paese"), StringLength(2)]
        public string CodiceCinPaese { get; set; }

        [Column("swift"), StringLength(15)]
        public string CodiceSwift { get; set; }

        /// <summary>
        /// 34 characters is the maximum IBAN length allowed by the standard, so any country's IBAN
        /// fits.
        /// </summary>
        [Column("iban"), StringLength(34)]
        public string CodiceIban { get; set; }

        /// <summary>
        /// Web has no StringLength, so model validation puts no limit on its length.
        /// </summary>
        [Column("sito")]
        public string Web { get; set; }

        [Column("tipo")]
        public TipologiaRisorsaFinanziaria Tipologia { get; set; }
    }
}
