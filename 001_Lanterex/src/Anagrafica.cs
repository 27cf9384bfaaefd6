/*
 * Anagrafica entity mapped to database columns through Column attributes. Its optional links to
 * Nazione, AreaGeografica and Valuta are each held both as a nullable id and as a navigation
 * object. It also carries blocks for the bank, two contacts and the registered office. Validation
 * attributes limit string lengths and formats before saving.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex
{
  public class Anagrafica : BaseEntity
  {
    /// <summary>
    /// ModelloId maps to idmodello and, unlike the other ids, has no RelatedId attribute and no
    /// matching navigation property.
    /// </summary>
    [Column("idmodello")]
    public int? ModelloId { get; set; }

    [Display(Name = "Nazione")]
    [Column("idnazione")]
    [RelatedId]
    public int? NazioneId { get; set; }

    public Nazione Nazione { get; set; }

    [Display(Name = "Area geografica")]
    [Column("idareageografica")]
    [RelatedId]
    public int? AreaGeograficaId { get; set; }

    public AreaGeografica AreaGeografica { get; set; }

    [Display(Name = "Valuta")]
    [Column("idvaluta")]
    [RelatedId]
    public int? ValutaId { get; set; }

    public Valuta Valuta { get; set; }

    /// <summary>
    /// Holds only the id of the default address, with no navigation property of its own; Indirizzi
    /// holds the list of addresses.
    /// </summary>
    [Column("idindirizzopredefinito")]
    [RelatedId]
    public int? IndirizzoPredefinitoId { get; set; }

    public List<Indirizzo> Indirizzi { get; set; }

    public SchedaCliente SchedaCliente { get; set; }

    public SchedaFornitore SchedaFornitore { get; set; }

    [Column("isattivo")]
    public bool Stato { get; set; }

    /// <summary>
    /// This flag and the four after it (Cliente, Fornitore, Agente, Vettore, CapoArea) share the
    /// AnagraficaTypeRequired attribute, and each is stored in an is-prefixed column.
    /// </summary>
    [AnagraficaTypeRequired]
    [Column("iscliente")]
    public bool Cliente { get; set; }

    [AnagraficaTypeRequired]
    [Column("isfornitore")]
    public bool Fornitore { get; set; }

    [AnagraficaTypeRequired]
    [Column("isagente")]
    public bool Agente { get; set; }

    [AnagraficaTypeRequired]
    [Column("isvettore")]
    public bool Vettore { get; set; }

    [AnagraficaTypeRequired]
    [Column("iscapoarea")]
    [Display(Name = "Capo area")]
    public bool CapoArea { get; set; }

    [Display(Name = "Persona giuridica")]
    [Column("ispersonagiuridica")]
    public bool PersonaGiuridica { get; set; }

    public Banca Banca { get; set; }

    public AnagraficaNominativo1 Nominativo1 { get; set; }

    public AnagraficaNominativo2 Nominativo2 { get; set; }

    public AnagraficaSedeLegale SedeLegale { get; set; }

    [StringLength(10)]
    public string Codice { get; set; }

    [Display(Name = "Data inserimento")]
    public DateTime? DataInserimento { get; set; }

    /// <summary>
    /// This is the only required text field. A null or blank name fails validation, and so does one
    /// longer than 60 characters.
    /// </summary>
    [Display(Name = "Ragione sociale")]
    [Required]
    [StringLength(60)]
    public string RagioneSociale1 { get; set; }

    [Display(Name = "Ragione sociale 2")]
    [StringLength(60)]
    public string RagioneSociale2 { get; set; }

    /// <summary>
    /// Both checks apply here: at most 50 characters and a valid address format. A null value
    /// passes both.
    /// </summary>
    [StringLength(50)]
    [EmailAddress]
    [Display(Name = "Email")]
    public string EMail { get; set; }

    [Display(Name = "Web")]
    [Column("http")]
    [StringLength(50)]
    public string SitoWeb { get; set; }

    [StringLength(30)]
    [Vat(true)]
    public string PartitaIva { get; set; }

    [StringLength(20)]
    [Display(Name = "Codice fiscale")]
    [FiscalCode(true)]
    public string CodiceFiscale { get; set; }

    public string Note { get; set; }

    [Display(Name = "Note importanti")]
    public string NoteImportanti { get; set; }

    [StringLength(120)]
    [EmailAddress]
    public string Pec { get; set; }

    /// <summary>
    /// Allows up to seven characters. It is read from and written to the indicepa column, whose
    /// name differs from the property's.
    /// </summary>
    [Display(Name = "Codice destinatario")]
    [StringLength(7)]
    [Column("indicepa")]
    public string CodiceDestinatario { get; set; }

    [Display(Name = "Dichiarazione d'intento")]
    [StringLength(200)]
    public string DichiarazioneIntento { get; set; }

    [Display(Name = "Riferimento amministrazione")]
    [StringLength(20)]
    public string RiferimentoAmministrazione { get; set; }
  }
}
