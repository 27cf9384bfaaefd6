/*
 * Price list entity with optional supplier and currency references, a required name, a
 * VAT-included flag, markup, creation date and validity window. It also holds a list type, a price
 * calculation mode, notes and its Prezzo rows.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex
{
    public class Listino: BaseEntity
    {
        [Column("idfornitore")]
        [RelatedId]
        public int? FornitoreId { get; set; }
        public Anagrafica Fornitore { get; set; }

        [Column("idvaluta")]
        [RelatedId]
        public int? ValutaId { get; set; }
        public Valuta Valuta { get; set; }

        [Required]
        [StringLength(40)]
        public string Nome { get; set; }
        [Column("isivainclusa")]
        public bool IvaInclusa { get; set; }
        public decimal Ricarico { get; set; }
        public DateTime? DataCreazione { get; set; }
        /// <summary>
        /// ValidoDal and ValidoAl are nullable, so either bound of the window may be unset.
        /// </summary>
        public DateTime? ValidoDal { get; set; }
        public DateTime? ValidoAl { get; set; }
        public TipoListino TipoListino { get; set; }
        /// <summary>
        /// Property CalcoloPrezzi is stored in column "calcoloprezzo".
        /// </summary>
        [Column("calcoloprezzo")]
        public CalcoloPrezzi CalcoloPrezzi { get; set; }
        public string Note { get; set; }

        /// <summary>
        /// No initialiser, so Righe is null until loaded or assigned.
        /// </summary>
        public List<Prezzo> Righe { get; set; }
    }
}
