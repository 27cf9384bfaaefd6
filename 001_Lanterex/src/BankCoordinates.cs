/*
 * Splits an Italian IBAN into its ABI, CAB, account and CIN parts after upper-casing it, checking
 * the country prefix and validating it with IbanAttribute. IsValidIban runs the same validation on
 * its own, without the prefix check.
 */
using System;

namespace Lanterex
{
    /// <summary>
    /// IBAN format: http://en.wikipedia.org/wiki/International_Bank_Account_Number
    /// Italian IBAN electronic specifications: http://www.ebaweb.it/iban/specifiche.pdf
    /// </summary>
    public static class BankCoordinates
    {
        public static (string Abi, string Cab, string Cc, string Cin) FromIban(string iban)
        {
            if (iban == null)
            {
                throw new ArgumentNullException(nameof(iban));
            }

            // Upper-casing first lets lower-case input such as "it..." pass the prefix check.
            iban = iban.ToUpper();

            if (!iban.StartsWith("IT"))
            {
                throw new System.InvalidOperationException("Only Italian IBANs are currently supported.");
            }

            if (!new IbanAttribute().IsValid(iban))
            {
                throw new ArgumentException("Invalid IBAN value.");
            }

            // The offsets assume the Italian layout: country code at 0–1, check digits at 2–3, CIN
            // at 4, ABI at 5–9 and CAB at 10–14. The account number runs from index 15 to the end,
            // so in a 27-character IBAN it is 12 characters long.
            var abi = iban.Substring(5, 5);
            var cab = iban.Substring(10, 5);
            var cc = iban.Substring(15);
            var cin = iban.Substring(4, 1);

            return (abi, cab, cc, cin);
        }

        public static bool IsValidIban(string iban) => new IbanAttribute().IsValid(iban);
    }
}
