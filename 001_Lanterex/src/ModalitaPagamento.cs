/*
 * Payment method entity with a required name of up to 30 characters, an optional four-character
 * code stored in column "codicepagamentopa", and a flag stored as "isriba".
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex
{
    public class ModalitaPagamento: BaseEntity
    {
        [Display(Name = "Modalità di pagamento")]
        [StringLength(30)]
        [Required]
        public string Nome { get; set; }
        [Column("codicepagamentopa")]
        [StringLength(4)]
        public string CodicePagamentoFE { get; set; }
        [Column("isriba")]
        public bool RicevutaBancaria { get; set; }
    }
}
