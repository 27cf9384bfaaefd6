/*
 * Eight string choices, four for sales and four for purchases, all checked by the same value
 * attribute; Preferenze links to them through its RicercaArticolo property.
 */
namespace Lanterex;

public class RicercaArticolo : BaseEntity
{
    #region Properties
    [RicercaArticoloValue]
    public string VenditeCampo1 { get; set; }

    [RicercaArticoloValue]
    public string VenditeCampo2 { get; set; }

    [RicercaArticoloValue]
    public string VenditeCampo3 { get; set; }

    [RicercaArticoloValue]
    public string VenditeCampo4 { get; set; }

    [RicercaArticoloValue]
    public string AcquistiCampo1 { get; set; }

    [RicercaArticoloValue]
    public string AcquistiCampo2 { get; set; }

    [RicercaArticoloValue]
    public string AcquistiCampo3 { get; set; }

    [RicercaArticoloValue]
    public string AcquistiCampo4 { get; set; }
    #endregion
}
