/*
 * Accounting account with a section, a type, an optional bank link, a subaccount and a
 * description. The stored account code sits in Raw, mapped to the conto column.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex
{
    public class ContoContabile : BaseEntity
    {
        [Column("idbanca")]
        [RelatedId]
        public int? BancaId { get; set; }          
        public SezioneConto Sezione { get; set; }
        [Column("tipoconto")]
        public TipoConto Tipo { get; set; }
        [StringLength(25)]
        [Column("conto")]
        public string Raw { get; set; }
        [StringLength(5)]
        public string Sottoconto { get; set; }
        [StringLength(80)]
        [Column("nome")]
        public string Descrizione { get; set; }

        /// <summary>
        /// Computed on each read by passing Raw through Utils.ContoRawToConto. It has no setter, so
        /// any change goes through Raw.
        /// </summary>
        public string Conto { 
            get
            { 
                return Utils.ContoRawToConto(Raw);
            } 
        } 
    }
}
