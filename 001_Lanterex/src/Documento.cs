/*
 * Models a document header with its party, agent, carrier, payment, destination, currency,
 * warehouse reason and up to four VAT reasons, along with its lines, expenses, due dates and send
 * records. Next to the inputs (discounts, withholding, pension fund, Enasarco, bonus) it stores
 * many totals, held in four parallel VAT slots and in document-wide sums, each mapped to its own
 * column. BancaDocumento, BeneServizio and CausaleIva are attached through navigation properties
 * paired with id columns.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex
{
    public class Documento : BaseEntity
    {                   
        /// <summary>
        /// The party is required (non-nullable id), while every other link below is optional.
        /// Anagrafica, Agente and Vettore all point at the Anagrafica type.
        /// </summary>
        [Column("idanagrafica")]
        [RelatedId]
        public int AnagraficaId { get; set; }
        public Anagrafica Anagrafica { get; set; }

        [Column("idcausaledocumento")]
        [RelatedId]
        public int? CausaleDocumentoId { get; set; }
        public CausaleDocumento CausaleDocumento { get; set; }
        
        [Column("idagente")]
        [RelatedId]
        public int? AgenteId { get; set; }
        public Anagrafica Agente { get; set; }

        [Column("idpagamento")]
        [RelatedId]
        public int? PagamentoId { get; set; }
        public Pagamento Pagamento { get; set; }

        [Column("idvettore")]
        [RelatedId]
        public int? VettoreId { get; set; }
        public Anagrafica Vettore { get; set; }

        [Column("idivacassaprevidenziale")]
        [RelatedId]
        public int? CassaPrevidenzialeCausaleIvaId { get; set; }
        /// <summary>
        /// ModelloId has no navigation here. The CausaleIva just below pairs by name with
        /// CassaPrevidenzialeCausaleIvaId above it.
        /// </summary>
        [Column("idmodello")]
        [RelatedId]
        public int? ModelloId { get; set; }
        public CausaleIva CassaPrevidenzialeCausaleIva { get; set; }

        [Column("iddestinazione")]
        [RelatedId]
        public int? DestinazioneId { get; set; }
        public Indirizzo Destinazione { get; set; }

        [Column("idvaluta")]
        [RelatedId]
        public int? ValutaId { get; set; }
        public Valuta Valuta { get; set; }

        [Column("idcausalemagazzino")]
        [RelatedId]
        public int? CausaleMagazzinoId { get; set; }
        public CausaleMagazzino CausaleMagazzino { get; set; }
                
        /// <summary>
        /// The header has four VAT slots. Slot n pairs IvanCausaleIvaId with IvanImponibile,
        /// IvanImponibileLordo and IvanImposta further down, so the header holds totals for at most
        /// four VAT reasons.
        /// </summary>
        [Column("idiva1")]
        [RelatedId]
        public int? Iva1CausaleIvaId { get; set; }
        public CausaleIva Iva1CausaleIva { get; set; }

        [Column("idiva2")]
        [RelatedId]
        public int? Iva2CausaleIvaId { get; set; }
        public CausaleIva Iva2CausaleIva { get; set; }

        [Column("idiva3")]
        [RelatedId]
        public int? Iva3CausaleIvaId { get; set; }
        public CausaleIva Iva3CausaleIva { get; set; }

        [Column("idiva4")]
        [RelatedId]
        public int? Iva4CausaleIvaId { get; set; }
        public CausaleIva Iva4CausaleIva { get; set; }

        [Column("idtipodocumento")]
        [Display(Name = "Tipologia")]
        public TipoDocumento TipoDocumento { get; set; }

        [Display(Name = "Documento fiscale")]      
        public DocumentoFiscale DocumentoFiscale { get; set; }
        [Column("isdestinazionediversa")]
        public bool DestinazioneDiversa { get; set; }
        [Column("isivaesclusa")]
        public bool IvaEsclusa { get; set; }
        [Column("isritenutaincludecassaprevidenziale")]
        public bool RitenutaIncludeCassaPrevidenziale { get; set; }
        [Column("classe")]
        public ClasseDocumento ClasseDocumento { get; set; }

        public int? Contatto { get; set; }

        [StringLength(40)]
        public string NumeroParteTesto { get; set; }

        /// <summary>
        /// Range rejects zero and negative values, so the numeric part starts at 1.
        /// </summary>
        [Range(1, int.MaxValue)]
        public int NumeroParteNumerica { get; set; }

        public DateTime Data { get; set; }


        public StatoDocumento Stato { get; set; }

        /// <summary>
        /// The quote expiry date is stored in the datavalidità column.
        /// </summary>
        [Column("datavalidità")]
        public DateTime? DataScadenzaPreventivo { get; set; }

        public DateTime? DataInizioScadenze { get; set; }

        [Column("sconto")]
        public decimal ScontoPercentuale { get; set; }

        [Column("scontoincondizionato")]
        public decimal ScontoIncondizionatoImporto { get; set; }
        [Column("abbuono")]
        public decimal AbbuonoImporto { get; set; }

        /// <summary>
        /// RitenutaPercentuale maps to ritenutaacconto and QuotaRitenutaSuImponibile maps to
        /// ritenutaaccontosuimponibile. The resulting amount, TotaleRitenuta, maps to
        /// ritenutaaccontoimporto.
        /// </summary>
        [Column("ritenutaacconto")]
        public decimal RitenutaPercentuale { get; set; }
        public decimal EnasarcoPercentuale { get; set; }
        public decimal EnasarcoImporto { get; set; }

        [Column("ritenutaaccontosuimponibile")]
        public decimal QuotaRitenutaSuImponibile { get; set; }

        public decimal Cambio { get; set; }

        [StringLength(50)]
        public string CassaPrevidenzialeNome { get; set; }
        [Column("cassaprevidenziale")]
        public decimal CassaPrevidenzialePercentuale { get; set; }

        public string Note { get; set; }

        [Column("scontopagamento")]
        public decimal ScontoPagamentoPercentuale { get; set; }

        /// <summary>
        /// Taxable amount for each VAT slot. The Lordo set below is stored separately in the
        /// ivaNimponibilelordo columns.
        /// </summary>
        [Column("iva1imponibile")]
        public decimal Iva1Imponibile { get; set; }
        [Column("iva2imponibile")]
        public decimal Iva2Imponibile { get; set; }
        [Column("iva3imponibile")]
        public decimal Iva3Imponibile { get; set; }
        [Column("iva4imponibile")]
        public decimal Iva4Imponibile { get; set; }

        [Column("iva1imponibilelordo")]
        public decimal Iva1ImponibileLordo { get; set; }
        [Column("iva2imponibilelordo")]
        public decimal Iva2ImponibileLordo { get; set; }
        [Column("iva3imponibilelordo")]
        public decimal Iva3ImponibileLordo { get; set; }
        [Column("iva4imponibilelordo")]
        public decimal Iva4ImponibileLordo { get; set; }

        public decimal Iva1Imposta { get; set; }
        public decimal Iva2Imposta { get; set; }
        public decimal Iva3Imposta { get; set; }
        public decimal Iva4Imposta { get; set; }

        /// <summary>
        /// The totals are plain stored columns and nothing here computes them, so whatever code
        /// fills them must keep them consistent with the lines. TotaleDocumento maps to
        /// totalefattura.
        /// </summary>
        [Column("ritenutaaccontoimporto")]
        public decimal TotaleRitenuta { get; set; }
        [Column("cassaprevidenzialeimporto")]
        public decimal TotaleCassaPrevidenziale { get; set; }
        public decimal TotaleSpese { get; set; }
        public decimal TotaleSpeseEsenti { get; set; }
        public decimal TotaleSpeseNonEsenti { get; set; }
        public decimal TotaleMerce { get; set; }
        public decimal TotaleMerceScontata { get; set; }
        public decimal TotaleImponibile { get; set; }
        public decimal TotaleImposta { get; set; }
        public decimal TotaleEsente { get; set; }
        [Column("totalefattura")]
        public decimal TotaleDocumento { get; set; }

        [Display(Name = "Netto a pagare")]
        public decimal NettoAPagare { get; set; }


        public decimal TotaleSplitPayment { get; set; }
        public decimal Bollo { get; set; }

        public string XmlFileName { get; set; }

        [StringLength(20)]
        public string RiferimentoAmministrazione { get; set; }

        public BancaDocumento Banca { get; set; }
        public DatiTrasporto DatiTrasporto { get; set; }
        public DatiSdi DatiSdi { get; set; }
        public DatiPA DatiPA { get; set; }

        /// <summary>
        /// NotEmpty marks the line list. The lines are BeneServizio rows that point back to this
        /// document through their DocumentoId.
        /// </summary>
        [NotEmpty]
        public List<BeneServizio> Righe { get; set; }
        public List<SpesaDocumento> SpeseDocumento { get; set; }
        public List<Scadenza> Scadenze { get; set; }

        /// <summary>
        /// Numero is marked as database-computed, so the database supplies its value and a value
        /// set on the entity is not written.
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.Computed)]
        public string Numero { get; set; }
        public DocumentoMediaFile MediaFile { get; set; }


        /// <summary>
        /// Allegato is stored in the pdf column.
        /// </summary>
        [Column("pdf")]
        public string Allegato { get; set; }

        /// <summary>
        /// Tied to BonusFiscalePercentuale through RequiredIf, in the same way BeneServizio ties
        /// MagazzinoId to Codice.
        /// </summary>
        [RequiredIf(nameof(BonusFiscalePercentuale))]
        public string BonusFiscaleCausale { get; set; }
        public decimal BonusFiscaleImporto { get; set; }
        public decimal BonusFiscalePercentuale { get; set; }

       
        /// <summary>
        /// A document can hold several ProgressivoInvio records.
        /// </summary>
        public List<ProgressivoInvio> ProgressivoInvio { get; set; }



    }
}
