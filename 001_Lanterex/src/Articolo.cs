/*
 * Articolo entity. Its optional links to CategoriaMerceologica, GruppoMerceologico, CausaleIva,
 * Taglia, Marca, Produttore and Reparto are each kept as a nullable id plus a navigation object,
 * mapped to id-prefixed columns. It also carries codes, costs, two units of measure with a
 * conversion factor, a media file, sale and purchase accounts, and a DistintaBase list of
 * Componente entries.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Net.Http;
using System.Collections.Generic;

namespace Lanterex
{
  public class Articolo : BaseEntity
  {
    [Column("idcategoria")]
    [RelatedId]
    public int? CategoriaMerceologicaId { get; set; }
    public CategoriaMerceologica CategoriaMerceologica { get; set; }

    [Column("idgruppo")]
    [RelatedId]
    public int? GruppoMerceologicoId { get; set; }
    public GruppoMerceologico GruppoMerceologico { get; set; }

    [Column("idcausaleiva")]
    [RelatedId]
    public int? CausaleIvaId { get; set; }
    public CausaleIva CausaleIva { get; set; }

    [Column("idtaglia")]
    [RelatedId]
    public int? TagliaId { get; set; }
    public Taglia Taglia { get; set; }

    [Column("idmarca")]
    [RelatedId]
    public int? MarcaId { get; set; }
    public Marca Marca { get; set; }

    [Column("idproduttore")]
    [RelatedId]
    public int? ProduttoreId { get; set; }
    public Produttore Produttore { get; set; }

    [Column("idreparto")]
    [RelatedId]
    public int? RepartoId { get; set; }
    public Reparto Reparto { get; set; }   

    /// <summary>
    /// Nome (up to 254 characters) and Codice (up to 30) are the only required fields; a blank
    /// value in either fails validation.
    /// </summary>
    [Required]
    [StringLength(254)]
    public string Nome { get; set; }

    [Required]
    [StringLength(30)]
    public string Codice { get; set; }

    [StringLength(25)]
    public string NomeBreve { get; set; }

    [StringLength(30)]
    public string CodiceFornitore { get; set; }
    
    [StringLength(30)]
    public string CodiceProduttore { get; set; }

    [Column("gestione")]
    public GestioneArticolo GestioneArticolo { get; set; }

    [Column("contesto")]
    public ContestoArticolo ContestoArticolo { get; set; }
    
    [StringLength(128)]
    public string BarCode { get; set; }

    /// <summary>
    /// Both costs are decimal, so amounts avoid binary floating-point rounding. The conversion
    /// factor below, by contrast, is a double.
    /// </summary>
    public decimal CostoUltimo { get; set; }

    public decimal CostoMedio { get; set; }

    [Column("isumintera")]
    public bool UnitàMisuraIntera { get; set; }

    [Column("iscomposto")]
    public bool ArticoloComposto { get; set; }

    [Column("isattivo")]
    public bool Stato { get; set; }

    public DateTime? DataInserimento { get; set; }

    [Column("ummovimenti")]
    public string UnitàMisuraMovimenti { get; set; }

    [Column("uminventario")]
    public string UnitàMisuraInventario { get; set; }

    /// <summary>
    /// A double stored in umfattoreconversione; it stays 0 when nothing sets it.
    /// </summary>
    [Column("umfattoreconversione")]
    public double FattoreConversioneUnitàMisura { get; set; }

    public string Note { get; set; }

    public ArticoloMediaFile MediaFile { get; set; }

    /// <summary>
    /// Both accounts are kept as raw strings, even though their columns carry the id prefix that
    /// this class otherwise uses for nullable integer keys.
    /// </summary>
    [Column("idcontovendita")]
    public string ContoRawVendita { get; set; }

    [Column("idcontoacquisto")]
    public string ContoRawAcquisto { get; set; }

    public List<Componente> DistintaBase { get; set; }
  }
}
