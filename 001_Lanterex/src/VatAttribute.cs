/*
 * Validates an Italian VAT number: eleven digits whose last digit must match a checksum computed
 * from the first ten. Null passes, and a non-string value throws on the cast. FiscalCodeAttribute
 * also calls IsValid(object) on a new instance for 11-character codes.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.Globalization;
using Microsoft.AspNetCore.Mvc.ModelBinding.Validation;

namespace Lanterex
{
    public class VatAttribute: ValidationAttributeBase
    {
        /// <summary>
        /// With prefixAllowed true, a 13-character value starting with IT is also accepted; its
        /// leading IT is removed.
        /// </summary>
        public VatAttribute(Boolean prefixAllowed = false)
        {
            PrefixAllowed = prefixAllowed;
        }

        private Boolean PrefixAllowed { get; }

        protected override ValidationResult IsValid(object value, ValidationContext validationContext)
        {
            if (IsValid(value))
                return ValidationResult.Success;
            else
                return new ValidationResult(GetErrorMessage());
        }

        protected override string GetErrorMessage()
        {
            return "Partita Iva non valida.";
        }

        public override bool IsValid(object value)
        {
            if (value == null)
                return true;

            string iva = ((String)value);

            if (iva.Length != 11)
            {
                if (!PrefixAllowed)
                    return false;

                if (iva.Length != 13)
                    return false;

                // The prefix check is case-sensitive, so a value starting with "it" fails.
                if (iva.StartsWith("IT"))
                    iva = iva.Substring(2);
                else
                    return false;
            }

            // The parse only screens out anything but digits (no sign, space, separator or
            // exponent); the checksum below still parses digit by digit.
            if (!Double.TryParse(iva, NumberStyles.None, CultureInfo.InvariantCulture, out double number))
                return false;

            if (number < 0)
                return false;

            // Digits at indices 0, 2, 4, 6 and 8 are added as they are. Each digit r at an odd
            // index is doubled, and 9 is subtracted when r is 5 or more, computed as floor(r / 5)
            // + 2r, mod 10. For example, r = 7 gives 1 + 14 = 15, which becomes 5.
            int s = 0;
            for (int i = 0; i <= 9; i += 2)
            {
                s += Int32.Parse(iva.Substring(i, 1));
                int r = Int32.Parse(iva.Substring(i + 1, 1));
                s += Convert.ToInt32(Math.Floor((double)r / 5) + (r << 1)) % 10;
            }

            // The check digit is 10 minus s mod 10, with 10 mapped to 0; e.g. s = 37 gives 3.
            // Subtracting the 11th digit leaves 0 only when the two match.
            int c = 10 - (s % 10);
            if (c == 10)
                c = 0;
            c -= Int32.Parse(iva.Substring(10));

            return c == 0;
        }

        public override void AddValidation(ClientModelValidationContext context)
        {
            context.Attributes.Add("data-val-custom-vat", GetErrorMessage());
            // Tells client script to run the "vat" callback for this field.
            context.Attributes.Add("data-val-custom-vat-validationcallback", "vat");
        }
    }
}
