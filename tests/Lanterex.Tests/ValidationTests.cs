/*
 * Runs DataAnnotations validation on library models and checks the Italian messages for fiscal
 * code, VAT number, IBAN, account and allowed-value fields.
 */
using System.ComponentModel.DataAnnotations;
using Xunit;

namespace Lanterex.Tests;

public class ValidationTests
{
    /// <summary>
    /// validateAllProperties is true, so every property attribute is checked, not only the required
    /// ones.
    /// </summary>
    static List<string> Errors(object instance)
    {
        var results = new List<ValidationResult>();
        Validator.TryValidateObject(instance, new ValidationContext(instance), results, true);
        return results.Select(r => r.ErrorMessage!).ToList();
    }

    /// <summary>
    /// Checks a candidate value against one property's attributes without assigning it to the
    /// instance.
    /// </summary>
    static List<string> Errors(object instance, string property, object value)
    {
        var results = new List<ValidationResult>();
        Validator.TryValidateProperty(value, new ValidationContext(instance) { MemberName = property }, results);
        return results.Select(r => r.ErrorMessage!).ToList();
    }

    /// <summary>
    /// RagioneSociale1 is filled, so only the code and role rules can fail.
    /// </summary>
    static Anagrafica Anagrafica(string codiceFiscale, string partitaIva, bool cliente = true)
        => new() { RagioneSociale1 = "Rossi Srl", Cliente = cliente, CodiceFiscale = codiceFiscale, PartitaIva = partitaIva };

    [Fact]
    public void Anagrafica_checks_fiscal_code_vat_and_role()
    {
        Assert.Empty(Errors(Anagrafica("RSSMRA85T10A562S", "12345678903")));
        // An 11-digit fiscal code is a company's VAT number; "IT" prefix allowed on the VAT.
        Assert.Empty(Errors(Anagrafica("12345678903", "IT12345678903")));
        // Only the last character differs from the valid code above, so the check character fails.
        Assert.Equal(new[] { "Codice fiscale non valido." }, Errors(Anagrafica("RSSMRA85T10A562T", null!)));
        // The last digit differs from 12345678903, failing the VAT check digit; the next case has
        // a letter instead.
        Assert.Equal(new[] { "Partita Iva non valida." }, Errors(Anagrafica(null!, "12345678904")));
        Assert.Equal(new[] { "Partita Iva non valida." }, Errors(Anagrafica(null!, "12345678e10")));
        // With Cliente false and neither code, other messages may appear as well, so only this one
        // is looked for.
        Assert.Contains(Errors(Anagrafica(null!, null!, cliente: false)), e => e.StartsWith("È necessario indicare almeno uno tra"));
    }

    [Fact]
    public void Banca_checks_the_iban()
    {
        Assert.Empty(Errors(new Banca { Iban = "IT60X0542811101000000123456" }));
        Assert.NotEmpty(Errors(new Banca { Iban = "IT61X0542811101000000123456" }));
    }

    [Fact]
    public void Account_checks_email_and_password_confirmation()
    {
        AccountConfirmPassword Account(string email, string confirm) => new()
        {
            UserName = "mario.rossi", Password = "Abcdef1!", ConfirmPassword = confirm, EMail = email, Role = AccountRoles.Admin
        };

        Assert.Empty(Errors(Account("mario@example.com", "Abcdef1!")));
        // An address without @ gives exactly one error.
        Assert.Single(Errors(Account("mario.example.com", "Abcdef1!")));
        Assert.Equal(new[] { "I valori di Password, Conferma password devono coincidere" }, Errors(Account("mario@example.com", "Abcdef1?")));
    }

    [Fact]
    public void Preferenze_take_only_allowed_values()
    {
        var preferenze = new Preferenze();
        Assert.Empty(Errors(preferenze, nameof(Preferenze.Sesso), "F"));
        Assert.Equal(new[] { "Valori consentiti: M, F." }, Errors(preferenze, nameof(Preferenze.Sesso), "X"));
        Assert.Empty(Errors(preferenze, nameof(Preferenze.CausalePagamentoModelloCU), "A"));
        Assert.Single(Errors(preferenze, nameof(Preferenze.CausalePagamentoModelloCU), "ZZ"));
        // RicercaArticolo fields take only certain names: Codice is accepted for VenditeCampo1,
        // Prezzo is refused for AcquistiCampo4.
        Assert.Empty(Errors(new RicercaArticolo { VenditeCampo1 = "Codice" }));
        Assert.Single(Errors(new RicercaArticolo { AcquistiCampo4 = "Prezzo" }));
    }
}
