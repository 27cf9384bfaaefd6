/*
 * Validates an Italian fiscal code. An 11-character value passes if it starts with 8 or 9 or is a
 * valid VAT number. Any other value must match the 16-character personal layout and, in strict
 * mode, its final check letter. Null and empty values pass, and matching ignores case because the
 * value is upper-cased first.
 */
using Microsoft.AspNetCore.Mvc.ModelBinding.Validation;
using System;
using System.ComponentModel.DataAnnotations;
using System.Text.RegularExpressions;

namespace Lanterex
{
    public class FiscalCodeAttribute: ValidationAttributeBase
    {
        /// <summary>
        /// CF_CHAR_MAP and CF_NORMAL_MAP work together: a digit becomes the letter at the same
        /// position (0 becomes A, 9 becomes J), and a letter stays as it is. Both character kinds
        /// then share one lookup into the even and odd tables.
        /// </summary>
        private const string CF_CHAR_MAP = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ";
        private const string CF_NORMAL_MAP = "ABCDEFGHIJABCDEFGHIJKLMNOPQRSTUVWXYZ";
        private const string CF_EVEN_MAP = "ABCDEFGHIJKLMNOPQRSTUVWXYZ";
        /// <summary>
        /// The position of a letter in this string is its value at an odd position, e.g. 'A' gives
        /// 1 and 'B' gives 0.
        /// </summary>
        private const string CF_ODD_MAP = "BAKPLCQDREVOSFTGUHMINJWZYX";

        public FiscalCodeAttribute(Boolean strict = true)
        {
            Strict = strict;
        }

        protected override string GetErrorMessage()
        {
            return "Codice fiscale non valido.";
        }

        private Boolean Strict { get; }

        protected override ValidationResult IsValid(object value, ValidationContext validationContext)
        {
            if (IsValid(value))
                return ValidationResult.Success;
            else
                return new ValidationResult(GetErrorMessage());
        }

        public override bool IsValid(object value)
        {
            if (value == null)
                return true;

            if (value.ToString() == String.Empty)
                return true;

            // The cast throws for a non-string value whose text is not empty.
            string cf = ((String)value).ToUpper();
            // An 11-character value that fails these tests goes on to the pattern below, which
            // only accepts 16 characters.
            if (cf.Length == 11 && (cf.StartsWith("9") || cf.StartsWith("8") || new VatAttribute().IsValid(value)))
                return true;

            // Anchored at both ends, so characters after the 16th are rejected by the pattern.
            string PATTERN = "^[A-Z]{6}\\d{2}[A-Z]\\d{2}[A-Z]\\d{3}[A-Z]$";
            Match m = Regex.Match(cf, PATTERN);
            if (!m.Success)
                return false;

            if (!Strict)
                return true;

            // Characters at indices 1 to 13 are scored by their position in the even table, and
            // characters at indices 0 to 14 by the odd table. The check letter at index 15 must be
            // the letter whose index is s mod 26, e.g. s = 26 requires 'A'.
            int s = 0;
            for (int i = 1; i <= 13; i += 2)
                s += CF_EVEN_MAP.IndexOf(CF_NORMAL_MAP.ToCharArray()[ CF_CHAR_MAP.IndexOf(cf.ToCharArray()[i]) ]);
            for (int i = 0; i <= 14; i += 2)
                s += CF_ODD_MAP.IndexOf(CF_NORMAL_MAP.ToCharArray()[ CF_CHAR_MAP.IndexOf(cf.ToCharArray()[i]) ]);
            return s % 26 == cf.ToCharArray()[15] - 'A';
        }

        public override void AddValidation(ClientModelValidationContext context)
        {
            // Uses the same data-val-custom-vat key as VatAttribute but names the "fiscalCode"
            // callback.
            context.Attributes.Add("data-val-custom-vat", GetErrorMessage());
            context.Attributes.Add("data-val-custom-vat-validationcallback", "fiscalCode");
        }
    }
}
