/*
 * Records a payment due, optionally linked to an accounting entry, a registry party, a document
 * and a payment method, each by id and navigation property. The amount already paid and the
 * document number are computed by the database and read back. The remaining amount and the paid
 * state are derived in memory from the loaded values, so they reflect only what was last read.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex
{
    public class Scadenza : BaseEntity
    {
        [Column("idregistrazionecontabile"), RelatedId]
        public int? RegistrazioneContabileId { get; set; }
        public RegistrazioneContabile RegistrazioneContabile { get; set; }

        [Column("idanagrafica"), Display(Name = "Anagrafica"), RelatedId]
        public int? AnagraficaId { get; set; }
        public Anagrafica Anagrafica { get; set; }

        [Column("iddocumento"), RelatedId]
        public int? DocumentoId { get; set; }
        public Documento Documento { get; set; }

        [Column("idmodalitàpagamento"), Display(Name = "Pagamento"), RelatedId]
        public int? ModalitaPagamentoId { get; set; }
        public ModalitaPagamento ModalitaPagamento { get; set; }

        /// <summary>
        /// The manual-paid flag is stored on its own; Pagata does not consult it.
        /// </summary>
        [Column("ispagatamanualmente"), Display(Name = "Stato")]
        public bool PagataManualmente { get; set; }
        /// <summary>
        /// Example: with Importo 100 and ImportoPagato 100 this is true. With Importo 0 it is false
        /// even though nothing remains. With an overpayment of 120 the remainder is -20, so it is
        /// also false.
        /// </summary>
        public bool Pagata => Importo != decimal.Zero && ImportoDaPagare == decimal.Zero;

        [Column("datascadenza")]
        public DateTime Data { get; set; }

        [Display(Name = "Data pagamento")]
        public DateTime? DataPagamento { get; set; }

        [Column("documentodata"), Display(Name = "Data documento")]
        public DateTime? DataDocumento { get; set; }

        public decimal Importo { get; set; }

        [Display(Name = "Anno")]
        public int? PartitaAnno { get; set; }

        [Display(Name = "Numero")]
        public int? PartitaNumero { get; set; }

        public string Note { get; set; }

        public string Descrizione { get; set; }

        public int? DocumentoNumeroParteNumerica { get; set; }

        [StringLength(40)]
        public string DocumentoNumeroParteTesto { get; set; }

        /// <summary>
        /// Marked as computed, so the database fills this value and it is read back after a save.
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.Computed)]
        public string DocumentoNumero { get; set; }

        [DatabaseGenerated(DatabaseGeneratedOption.Computed)]
        [Display(Name = "Versato")]
        public decimal ImportoPagato { get; set; }

        /// <summary>
        /// Recomputed on every read from Importo and the database-computed ImportoPagato; for
        /// example, 150 − 50 = 100.
        /// </summary>
        [Display(Name = "Rimanenza")]
        public decimal ImportoDaPagare => Importo - ImportoPagato;

        /// <summary>
        /// New instances start as IncassoCliente unless the type is set explicitly.
        /// </summary>
        [Display(Name = "Tipo")]
        public TipoScadenza TipoScadenza { get; set; } = TipoScadenza.IncassoCliente;
    }
}
