/*
 * Checks the Italian labels ToClearString gives enum members, its fallback to the member name, and
 * the list ToBindableEnumValues builds for binding.
 */
using Xunit;

namespace Lanterex.Tests;

public class LabelTests
{
    [Fact]
    public void Enum_labels()
    {
        Assert.Equal("Incasso cliente", TipoScadenza.IncassoCliente.ToClearString());
        Assert.Equal("TD04 Nota credito", TipoDocumento.NotaCredito.ToClearString());
        Assert.Equal("Impossibilità di recapito", StatoSdi.DocumentoConImpossibilitàDiRecapito.ToClearString());
        // Members and enums without a label show their name; null stays null.
        Assert.Equal("None", TipoDocumento.None.ToClearString());
        Assert.Equal("None", new Documento().Stato.ToClearString());
        Assert.Equal("Ascending", Direction.Ascending.ToClearString());
        // The extension is called on a null Enum and returns null instead of throwing.
        Assert.Null(((Enum)null!).ToClearString());
    }

    [Fact]
    public void Bindable_enum_values()
    {
        // One entry per member, pairing the value with its int as BindableValue and its label as
        // Description.
        var values = Enum<DecorrenzaPrimaRata>.ToBindableEnumValues();
        Assert.Equal(Enum.GetValues<DecorrenzaPrimaRata>().Length, values.Count);
        var fineMese = values.Single(v => v.Value.Equals(DecorrenzaPrimaRata.FineMese));
        Assert.Equal((int)DecorrenzaPrimaRata.FineMese, fineMese.BindableValue);
        Assert.Equal("Fine mese", fineMese.Description);
    }
}
