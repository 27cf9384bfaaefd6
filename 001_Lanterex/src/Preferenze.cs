/*
 * Company profile settings: names, tax and registration codes, birth data, numbering and email
 * options, and many nullable ids linking causals, warehouses, price lists, VAT codes and document
 * models. It also owns objects for SDI settings, article search and three addresses. Most
 * properties map to explicitly named columns that differ from the property name. Renaming a
 * property therefore keeps the schema, while editing a Column value changes it.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex;

public class Preferenze : BaseEntity
{
    #region Properties

    [StringLength(60)]
    public string RagioneSociale1 { get; set; }

    [StringLength(60)]
    public string RagioneSociale2 { get; set; }

    [Vat(true)]
    public string PartitaIva { get; set; }

    [StringLength(15)]
    public string RegistroImprese { get; set; }

    [FiscalCode(true)]
    public string CodiceFiscale { get; set; }

    [Column("sia")]
    [StringLength(10)]
    public string CodiceSia { get; set; }

    [Column("rea")]
    [StringLength(10)]
    public string CodiceRea { get; set; }

    [Column("ispersonagiuridica")]
    public bool PersonaGiuridica { get; set; }

    /// <summary>
    /// Nullable, so a missing birth date is stored as null rather than a default date.
    /// </summary>
    public DateTime? DataNascita { get; set; }

    [Column("localitànascita")]
    [StringLength(40)]
    public string LocalitaNascita { get; set; }

    [StringLength(3)]
    public string ProvinciaNascita { get; set; }

    [SessoValue]
    public string Sesso { get; set; }

    [Column("attività")]
    [StringLength(60)]
    public string Attivita { get; set; }

    [Column("isivaesclusa")]
    public bool IvaEsclusa { get; set; }

    /// <summary>
    /// Range(1, 5) rejects 0, and a new instance holds 0, so the value must be set before
    /// validation passes; 6 also fails.
    /// </summary>
    [Column("decimali")]
    [Range(1, 5)]
    public int DecimaliPrezzoUnitario { get; set; }

    /// <summary>
    /// This id and the later causal, warehouse, price list, payment mode and VAT ids are nullable
    /// and have no navigation properties here. Null means no link, and only the id is stored.
    /// </summary>
    [Column("idcausaleproduzionecomponenti")]
    [RelatedId]
    public int? CausaleProduzioneComponentiId { get; set; }

    [Column("idcausaleproduzionecomposti")]
    [RelatedId]
    public int? CausaleProduzioneCompostiId { get; set; }

    [Column("idcausalemagazzinovendita")]
    [RelatedId]
    public int? CausaleMagazzinoVenditaId { get; set; }

    [Column("idcausalemagazzinoacquisto")]
    [RelatedId]
    public int? CausaleMagazzinoAcquistoId { get; set; }

    /// <summary>
    /// Navigation to the eight search field choices defined in RicercaArticolo.
    /// </summary>
    public RicercaArticolo RicercaArticolo { get; set; }

    /// <summary>
    /// Only the length is checked here, at most five characters; no format is enforced.
    /// </summary>
    [StringLength(5)]
    public string DataSpeciale1 { get; set; }

    [StringLength(5)]
    public string DataSpeciale2 { get; set; }

    /// <summary>
    /// Nullable, so null stays distinct from zero extra days.
    /// </summary>
    [Column("giornidataspeciale1")]
    public int? GiorniExtraDataSpeciale1 { get; set; }

    [Column("giornidataspeciale2")]
    public int? GiorniExtraDataSpeciale2 { get; set; }

    [Column("ispagatomanuale")]
    public bool PagatoManuale { get; set; }

    [Column("idcausalemagazzinomerci")]
    [RelatedId]
    public int? CausaleMagazzinoMerciId { get; set; }

    [Column("idmagazzinomerci")]
    [RelatedId]
    public int? MagazzinoMerciId { get; set; }

    [Column("idlistinomerci")]
    [RelatedId]
    public int? ListinoMerciId { get; set; }

    [Column("idmodalitapagamentomerci")]
    [RelatedId]
    public int? ModalitaPagamentoMerciId { get; set; }

    [Column("idivadocumenti")]
    [RelatedId]
    public int? DocumentiCausaleIvaId { get; set; }

    [Column("idmagazzinodocumenti")]
    [RelatedId]
    public int? DocumentiMagazzinoId { get; set; }

    [Column("idlistinodocumenti")]
    [RelatedId]
    public int? DocumentiListinoId { get; set; }

    /// <summary>
    /// Null passes both attributes. A non-null value must look like an address and fit in 50
    /// characters, while Pec allows 120.
    /// </summary>
    [StringLength(50)]
    [EmailAddress]
    public string EMail { get; set; }

    [Column("http")]
    [StringLength(50)]
    public string SitoWeb { get; set; }

    public int? AnnoContabile { get; set; }

    /// <summary>
    /// The property name contains an accented letter and maps to the short um column.
    /// </summary>
    [Column("um")]
    [StringLength(15)]
    public string UnitàDiMisura { get; set; }

    [Column("causalepagamentoritenuta")]
    [CausalePagamentoModelloCUValue]
    public string CausalePagamentoModelloCU { get; set; }

    /// <summary>
    /// Navigation to the SDI settings entity, whose columns carry the sdi prefix.
    /// </summary>
    public ImpostazioniSdi ImpostazioniSdi { get; set; }

    [Column("bilanciocee")]
    public TipoBilancio TipoBilancio { get; set; }

    public PeriodoIva PeriodoIva { get; set; }

    public LiquidazioneIva LiquidazioneIva { get; set; }

    [Column("editregistrazioneonemissione")]
    public bool ModificaRegistrazioneContabileAllaEmissione { get; set; }

    public bool OttimizzaEmissioneOrdini { get; set; }

    [Column("numerodocumentoconanno")]
    public bool AggiungiAnnoInCorsoAlNumeroDocumento { get; set; }

    [Column("cambiostatoddt")]
    public bool ConsentiCambioManualeStatoDdt { get; set; }

    [StringLength(1024)]
    public string EmailBody { get; set; }

    public bool EmailAutoSend { get; set; }

    public bool AutoProduzione { get; set; }

    /// <summary>
    /// StringLength sets only a maximum, so values shorter than seven characters also pass.
    /// </summary>
    [StringLength(7)]
    public string CodiceDestinatario { get; set; }

    [EmailAddress]
    [StringLength(120)]
    public string Pec { get; set; }

    /// <summary>
    /// Nullable model ids, one for each sales or purchase document kind; null leaves that kind
    /// without a linked model.
    /// </summary>
    [Column("idmodellovenditenotedebito")]
    [RelatedId]
    public int? ModelloVenditeNotaDebitoId { get; set; }

    [Column("idmodellovenditenotecredito")]
    [RelatedId]
    public int? ModelloVenditeNotaCreditoId { get; set; }

    [Column("idmodellovenditefattricevutefiscali")]
    [RelatedId]
    public int? ModelloVenditeRicevutaFiscaleId { get; set; }

    [Column("idmodellovenditefattprofessionisti")]
    [RelatedId]
    public int? ModelloVenditeFatturaProfessionistaId { get; set; }

    [Column("idmodellovenditefattdifferite")]
    [RelatedId]
    public int? ModelloVenditeFatturaDifferitaId { get; set; }

    [Column("idmodellovenditefattacconto")]
    [RelatedId]
    public int? ModelloVenditeFatturaAccontoId { get; set; }

    [Column("idmodelloacquistifattaccompagnatorie")]
    [RelatedId]
    public int? ModelloAcquistiFatturaAccompagnatoriaId { get; set; }

    [Column("idmodellovenditefattaccompagnatorie")]
    [RelatedId]
    public int? ModelloVenditeFatturaAccompagnaoriaId { get; set; }

    [Column("idmodelloacquistinotedebito")]
    [RelatedId]
    public int? ModelloAcquistiNotaDebitoId { get; set; }

    [Column("idmodelloacquistinotecredito")]
    [RelatedId]
    public int? ModelloAcquistiNotaCreditoId { get; set; }

    [Column("idmodelloacquistifattprofessionisti")]
    [RelatedId]
    public int? ModelloAcquistiFatturaProfessionistiId { get; set; }

    [Column("idmodelloacquistifattdifferite")]
    [RelatedId]
    public int? ModelloAcquistiFatturaDifferitaId { get; set; }

    [Column("idmodelloacquistifattacconto")]
    [RelatedId]
    public int? ModelloAcquistiFatturaAccontoId { get; set; }

    /// <summary>
    /// The three address entities share the same fields and differ only in their column name
    /// prefixes.
    /// </summary>
    public SedeLegale SedeLegale { get; set; }

    public SedeOperativa SedeOperativa { get; set; }

    public SedeAltra SedeAltra { get; set; }
    #endregion
}
