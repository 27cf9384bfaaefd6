/*
 * Stock record for one article in one warehouse, linked by id and by navigation property. It holds
 * on-hand, committed and ordered quantities, a minimum stock level with an under-stock flag, last
 * load and unload dates, and load and unload quantities and values. It also carries tag fields for
 * identifier, extended identifier, tag date and colour. Column attributes map several properties
 * to differently named columns, for example QuantitàInGiacenza to "giacenza" and Identificativo to
 * "tag".
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex
{
    public class Giacenza : BaseEntity
    {
        [Column("idmagazzino")]
        [RelatedId]
        public int MagazzinoId { get; set; }
        public Magazzino Magazzino { get; set; }
        
        [Column("idarticolo")]
        [RelatedId]
        public int ArticoloId { get; set; }
        public Articolo Articolo { get; set; }

        [Column("giacenza")]
        public decimal QuantitàInGiacenza { get; set; }
        public decimal QuantitàImpegnata { get; set; }
        public decimal QuantitàOrdinata { get; set; }
        public decimal ScortaMinima { get; set; }
        /// <summary>
        /// Boolean stored in column "isgestionesottoscorta".
        /// </summary>
        [Column("isgestionesottoscorta")]
        public bool GestioneSottoscorta { get; set; }
        
        public DateTime? DataUltimoCarico { get; set; }
        public DateTime? DataUltimoScarico { get; set; }
        /// <summary>
        /// Load and unload quantities and values are kept as four separate decimals.
        /// </summary>
        public decimal CaricoQuantità { get; set; }
        public decimal CaricoValore { get; set; }
        public decimal ScaricoQuantità { get; set; }
        public decimal ScaricoValore { get; set; }

        [Column("tag")]
        [StringLength(20)]
        public string Identificativo { get; set; }
        [Column("tagextra")]
        public string IdentificativoEsteso { get; set; }
        [Column("tagdata")]
        public DateTime? Data { get; set; }
        [StringLength(20)]
        public string Colore { get; set; }
    }
}
