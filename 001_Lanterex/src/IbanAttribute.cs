/*
 * Validates an IBAN with the mod-97 check. Null passes; any other value is cast to string, which
 * throws for a non-string. The check runs in a single pass over the characters and never builds
 * the rearranged number. The same error is also passed to an "iban" client callback.
 */
using Microsoft.AspNetCore.Mvc.ModelBinding.Validation;
using System.ComponentModel.DataAnnotations;


namespace Lanterex
{
    public class IbanAttribute : ValidationAttributeBase
    {
        protected override string GetErrorMessage()
        {
            return "Iban non valido.";
        }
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
            {
                return true;
            }

            return IsIbanChecksumValid((string)value);
        }

        private static bool IsIbanChecksumValid(string iban)
        {
            // IBAN must include the bank/branch and account identifier, and therefore the min length is 4.
            if (iban.Length < 4 || iban[0] == ' ' || iban[1] == ' ' || iban[2] == ' ' || iban[3] == ' ') return false;
            int mod = 0;
            for (int i = 0, n = iban.Length; i < n; ++i)
            {
                // The index (i + 4) % n starts after the first four characters and wraps back to
                // them at the end. This moves the country code and check digits to the end without
                // copying the string.
                char c = iban[(i + 4) % n];
                // Spaces are skipped anywhere after the first four characters; the guard above
                // rejects a space within those four.
                if (c == ' ') continue;
                int v;
                if ('0' <= c && c <= '9') v = c - '0';
                else if ('A' <= c && c <= 'Z') { v = c - 'A'; mod = (mod * 10 + (v / 10 + 1)) % 97; v %= 10;  }
                else if ('a' <= c && c <= 'z') { v = c - 'a'; mod = (mod * 10 + (v / 10 + 1)) % 97; v %= 10;  }
                else return false;
                // Taking % 97 at each step keeps mod below 97, so it cannot overflow on long
                // input.
                mod = (mod * 10 + v) % 97;
            }
            // A valid IBAN leaves a remainder of 1.
            return mod == 1;
        }

        public override void AddValidation(ClientModelValidationContext context)
        {
            context.Attributes.Add("data-val-custom-iban", GetErrorMessage());
            context.Attributes.Add("data-val-custom-iban-validationcallback", "iban");
        }
    }
}
