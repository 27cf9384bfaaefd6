/*
 * Header entity for a goods movement. It has a required warehouse reason id, optional payment
 * method and registry record ids with matching navigation properties, and an optional document id.
 * It also holds the movement date, description, external document number and date, a VAT-excluded
 * flag, notes and its MovimentoMerceRiga rows.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex
{
    public class MovimentoMerce:BaseEntity
    {
        [Column("idmodalitapagamento")]
        [RelatedId]
        public int? ModalitaPagamentoId { get; set; }
        public ModalitaPagamento ModalitaPagamento { get; set; }

        [Column("idcausalemagazzino")]
        [RelatedId]
        public int CausaleMagazzinoId { get; set; }
        public CausaleMagazzino CausaleMagazzino { get; set; }

        [Column("idanagrafica")]
        [RelatedId]
        public int? AnagraficaId { get; set; }
        public Anagrafica Anagrafica { get; set; }

        /// <summary>
        /// Unlike the other references, DocumentoId has no navigation property.
        /// </summary>
        [Column("iddocumento")]
        [RelatedId]
        public int? DocumentoId { get; set; }

        public DateTime Data { get; set; }

        /// <summary>
        /// Stored in column "nome" and limited to 50 characters.
        /// </summary>
        [Column("nome")]
        [StringLength(50)]
        public string Descrizione { get; set; }

        /// <summary>
        /// DocumentoNumero and DocumentoData map to columns "numerodoc" and "datadocumento".
        /// </summary>
        [Column("numerodoc")]
        [StringLength(20)]
        public string DocumentoNumero { get; set; }

        [Column("datadocumento")]
        public DateTime? DocumentoData { get; set; }

        /// <summary>
        /// Boolean stored in column "isivaesclusa".
        /// </summary>
        [Column("isivaesclusa")]
        public bool IvaEsclusa { get; set; }

        public string Note { get; set; }

        public List<MovimentoMerceRiga> Righe { get; set; }
    }
}
