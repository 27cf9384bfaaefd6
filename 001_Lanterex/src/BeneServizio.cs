/*
 * Models one line of a document, which is either an article or a service. The line links to a
 * warehouse, a VAT reason, a price list, an order line and a size, and it holds quantities, up to
 * four percentage discounts, a flat discount, commissions and prices. The Sconto property joins
 * the discount fields into one Italian-formatted string for display. DatiAggiuntivi carries an
 * optional tag, extended tag, date and colour. BeneServizioComputeData and
 * BeneServizioComputeResult are plain bags of non-nullable values for the inputs and the outputs
 * of a price calculation.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Globalization;
using System.Text;

namespace Lanterex;

public class BeneServizio : BaseEntity 
{        
    [Column("iddocumento")]
    public int DocumentoId { get; set; }

    [Column("idarticolo")]
    [RelatedId]
    public int? ArticoloId { get; set; }
    public Articolo Articolo { get; set; }

    [Column("idprestazione")]
    [RelatedId]
    public int? PrestazioneId { get; set; }
    public Prestazione Prestazione { get; set; }

    [RequiredIf(nameof(Codice))]
    [Column("idmagazzino")]
    [RelatedId]
    public int? MagazzinoId { get; set; }
    public Magazzino Magazzino { get; set; }     

    [Column("idcausaleiva")]
    [RelatedId]
    public int? CausaleIvaId { get; set; }
    public CausaleIva CausaleIva { get; set; }

    [Column("idlistino")]
    [RelatedId]
    public int? ListinoId { get; set; }
    public Listino Listino { get; set; }

    [Column("idordine")]
    [RelatedId]
    public int? OrdineId { get; set; }
    /// <summary>
    /// OrdineId and BeneServizioOrdineId reference an order and one of its lines (column
    /// idrigaordine). Neither has a navigation property here.
    /// </summary>
    [Column("idrigaordine")]
    [RelatedId]
    public int? BeneServizioOrdineId { get; set; }

    [Column("idtaglia")]
    [RelatedId]
    public int? TagliaId { get; set; }
    public Taglia Taglia { get; set; }

    public int Posizione { get; set; }

    [Column("codicearticolo")]
    [StringLength(30)]
    public string Codice { get; set; }
        
    [Required]
    public string Descrizione { get; set; }
        
    [StringLength(15)]
    public string UnitàMisura { get; set; }
                
    /// <summary>
    /// Quantità may be null, but QuantitàEvasa is never null and starts at zero.
    /// </summary>
    public decimal? Quantità { get; set; }
    public decimal QuantitàEvasa { get; set; }

    public decimal? Sconto1 { get; set; }
    public decimal? Sconto2 { get; set; }
    public decimal? Sconto3 { get; set; }
    public decimal? Sconto4 { get; set; }
    public decimal? ScontoIncondizionato { get; set; }
    [Column("provvigione")]
    public decimal? ProvvigioneAgente { get; set; }
    [Column("provvigionecapo")]
    public decimal? ProvvigioneCapoArea { get; set; }

    /// <summary>
    /// Every new line starts with this flag set to true.
    /// </summary>
    [Column("isritenuta")]
    public bool RitenutaFiscale { get; set; } = true;

    /// <summary>
    /// Maps to the idlistinoarticolo column, while Prezzo below holds the amount itself.
    /// </summary>
    [Column("idlistinoarticolo")]
    [RelatedId]
    public int? PrezzoId { get; set; }
            
    public decimal? Prezzo { get; set; }

    /// <summary>
    /// PrezzoScontato and Importo are stored in the prezzonetto and importonetto columns.
    /// </summary>
    [Column("prezzonetto")]
    public decimal? PrezzoScontato { get; set; }
    public decimal? PrezzoIvato { get; set; }
        
    [Column("importonetto")]
    public decimal? Importo { get; set; }

    public DatiAggiuntivi DatiAggiuntivi { get; set; }

    public string Sconto
    {
        get
        {
            // A sum of nullable decimals is null if any of the five values is null. Because null
            // == 0 is false, such a line still goes on to build the string from its non-null
            // values.
            decimal? totaleSconto = Sconto1 + Sconto2 + Sconto3 + Sconto4 + ScontoIncondizionato;
            // Only an exact zero total returns early; negative parts are dropped below by the > 0
            // checks.
            if(totaleSconto == 0)
            {
                return null;
            }
            StringBuilder strBuilder = new();
            // Any comparison with a null value is false, so null discounts are skipped. P2 treats
            // the value as a fraction, so 0.1 prints as ten percent with two decimals in it-IT
            // style.
            if(Sconto1 > 0)
            {
                strBuilder.Append(Convert.ToDecimal(Sconto1).ToString("P2", CultureInfo.CreateSpecificCulture("it-IT")));
            }
            if(Sconto2 > 0)
            {
                strBuilder.Append("+" + Convert.ToDecimal(Sconto2).ToString("P2", CultureInfo.CreateSpecificCulture("it-IT")));
            }
            if(Sconto3 > 0)
            {
                strBuilder.Append("+" + Convert.ToDecimal(Sconto3).ToString("P2", CultureInfo.CreateSpecificCulture("it-IT")));
            }
            if (Sconto4 > 0)
            {
                strBuilder.Append("+" + Convert.ToDecimal(Sconto4).ToString("P2", CultureInfo.CreateSpecificCulture("it-IT")));
            }
            // The flat discount is formatted as an it-IT currency amount ("c"), not as a
            // percentage.
            if (ScontoIncondizionato > 0)
            {
                strBuilder.Append("+" + Convert.ToDecimal(ScontoIncondizionato).ToString("c", CultureInfo.CreateSpecificCulture("it-IT")));
            }
            string sconto = strBuilder.ToString();
            // Every part after the first gets a leading '+', and TrimStart removes it when Sconto1
            // was skipped. For example, Sconto1 = 0.1 and Sconto2 = 0.05 join as ten percent +
            // five percent. If every part was skipped, the result is null rather than an empty
            // string.
            return !string.IsNullOrEmpty(sconto) ? sconto.TrimStart('+') : null;     
        }
    }
}
public class DatiAggiuntivi : BaseEntity
{        
    [StringLength(20)]
    [Column("tag")]
    public string Identificativo { get; set; }
    [Column("tagextra")]
    public string IdentificativoEsteso { get; set; }
    [Column("tagdata")]
    public DateTime? Data { get; set; }
    [StringLength(20)]
    public string Colore { get; set; }
}
public class BeneServizioComputeData{
    /// <summary>
    /// IvaEsclusa defaults to true. Unlike the nullable fields on BeneServizio, every amount here
    /// is a plain decimal that defaults to zero.
    /// </summary>
    public bool IvaEsclusa { get; set; } = true; 
    public int? CausaleIvaId { get; set; }
    public int? ListinoId { get; set; }
    public decimal Quantità { get; set; }
    public decimal Prezzo { get; set; }
    public decimal PrezzoIvato { get; set; }
    public decimal Sconto1 { get; set; }
    public decimal Sconto2 { get; set; }
    public decimal Sconto3 { get; set; }
    public decimal Sconto4 { get; set; }
    public decimal ScontoIncondizionato { get; set; }
}
/// <summary>
/// Holds the calculated list price, price with VAT, discounted price and line amount.
/// </summary>
public class BeneServizioComputeResult{
    public decimal Prezzo { get; set; }
    public decimal PrezzoIvato { get; set; }
    public decimal PrezzoScontato { get; set; }
    public decimal Importo { get; set; }
}
