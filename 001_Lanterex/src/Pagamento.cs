/*
 * Payment term entity with optional links to a payment mode, an expense and a financial resource,
 * and a required name. The remaining fields shape the instalments: their count, how the first one
 * is calculated and when it starts, extra days, month-end alignment and the interval between due
 * dates.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex;

public class Pagamento : BaseEntity
{

    [DisplayAttribute(Name = "Modalità di pagamento")]
    [Column("idmodalitàpagamento")]
    [RelatedId]
    public int? ModalitaPagamentoId { get; set; }

    /// <summary>
    /// Navigation for ModalitaPagamentoId; both stay null when no payment mode is linked.
    /// </summary>
    public ModalitaPagamento ModalitaPagamento { get; set; }

    [DisplayAttribute(Name = "Spesa")]
    [Column("idspesa")]
    [RelatedId]
    public int? SpesaId { get; set; }

    public Spesa Spesa { get; set; }

    [DisplayAttribute(Name = "Risorsa finanziaria")]
    [Column("idbanca")]
    [RelatedId]
    public int? RisorsaFinanziariaId { get; set; }

    public RisorsaFinanziaria RisorsaFinanziaria { get; set; }

    [DisplayAttribute(Name = "Pagamento")]
    [Required]
    [StringLength(60)]
    public string Nome { get; set; }

    [DisplayAttribute(Name = "Calcolo prima rata")]
    [Column("tipoprimarata")]
    public CalcoloPrimaRata CalcoloPrimaRata { get; set; }

    [DisplayAttribute(Name = "Decorrenza prima rata")]
    [Column("periodoprimarata")]
    public DecorrenzaPrimaRata DecorrenzaPrimaRata { get; set; }

    /// <summary>
    /// The property maps to the giorniextra column, so renaming the property leaves the schema
    /// unchanged.
    /// </summary>
    [DisplayAttribute(Name = "Giorni extra", Description = "Giorni aggiunti ad ogni scadenza")]
    [Column("giorniextra")]
    public int GiorniAggiuntivi { get; set; }

    public decimal Sconto { get; set; }

    [DisplayAttribute(Name = "Giorni prima rata")]
    public int InizioScadenze { get; set; }

    [DisplayAttribute(Name = "Allinea a fine mese", Description = "Applicato ad ogni scadenza")]
    public bool FineMese { get; set; }

    [DisplayAttribute(Name = "Art. 62 prodotti alimentari")]
    public bool GiorniEsatti { get; set; }

    [DisplayAttribute(Name = "Numero di rate")]
    public int Rate { get; set; }

    /// <summary>
    /// New instances start at 30, so an unset interval is 30 rather than 0, while Rate has no
    /// initializer and starts at 0.
    /// </summary>
    [DisplayAttribute(Name = "Successive ogni", Description = "Intervallo tra le scadenze")]
    public int Periodicità { get; set; } = 30;

    public string Note { get; set; }
}
