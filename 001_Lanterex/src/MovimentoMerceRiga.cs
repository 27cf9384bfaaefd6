/*
 * One line of a goods movement, tied to its header by MovimentoMerceId. It names a required
 * article and warehouse and optionally a price list, price entry, VAT reason and size. It holds
 * quantity, net and VAT-inclusive prices, a colour, and the same tag, extended tag and tag date
 * columns as the stock record.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex
{
    public class MovimentoMerceRiga : BaseEntity
    {
        [Column("idmovimento")]
        [RelatedId]
        public int MovimentoMerceId { get; set; }

        [Column("idarticolo")]
        [RelatedId]
        public int ArticoloId { get; set; }
        public Articolo Articolo { get; set; }

        /// <summary>
        /// ListinoId and MagazzinoId below are bare ids with no navigation property.
        /// </summary>
        [Column("idlistino")]
        [RelatedId]
        public int? ListinoId { get; set; }

        [Column("idmagazzino")]
        [RelatedId]
        public int MagazzinoId { get; set; }

        /// <summary>
        /// PrezzoId refers to a Prezzo through column "idlistinoarticolo".
        /// </summary>
        [Column("idlistinoarticolo")]
        [RelatedId]
        public int? PrezzoId { get; set; }
        public Prezzo Prezzo { get; set; }

        [Column("idcausaleiva")]
        [RelatedId]
        public int? CausaleIvaId { get; set; }
        public CausaleIva CausaleIva { get; set; }

        [Column("idtaglia")]
        [RelatedId]
        public int? TagliaId { get; set; }
        public Taglia Taglia { get; set; }

        public decimal Quantità { get; set; }

        /// <summary>
        /// PrezzoNetto is stored in column "prezzo", while PrezzoIvato keeps its default mapping.
        /// </summary>
        [Column("prezzo")]
        public decimal PrezzoNetto { get; set; }

        public decimal PrezzoIvato { get; set; }

        [StringLength(20)]
        public string Colore { get; set; }

        [Column("tag")]
        [StringLength(20)]
        public string Identificativo { get; set; }
        [Column("tagextra")]
        public string IdentificativoEsteso { get; set; }
        [Column("tagdata")]
        public DateTime? Data { get; set; }
    }
}
