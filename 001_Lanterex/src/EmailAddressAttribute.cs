/*
 * Checks that a string has exactly one '@' and that it is neither the first nor the last
 * character; nothing else about the address is checked. Null passes, so absence is left to other
 * attributes, and any non-string value fails.
 */
using Microsoft.AspNetCore.Mvc.ModelBinding.Validation;
using System.ComponentModel.DataAnnotations;

namespace Lanterex
{
    public class EmailAddressAttribute : ValidationAttributeBase
    {
        protected override ValidationResult IsValid(object value, ValidationContext validationContext)
        {
            if (value == null)
                return ValidationResult.Success;

            var input = value as string;
            if (input == null)
                return new ValidationResult(GetErrorMessage());

            int indexOfAtSymbol = input.IndexOf('@');
            // IndexOf returns -1 when there is no '@', which fails the first test. For example,
            // "a@b" has the '@' at index 1, its length is 3 and it has no second '@', so it
            // passes; "a@b@c" fails the last test.
            if (indexOfAtSymbol > 0
                && indexOfAtSymbol != input.Length - 1
                && indexOfAtSymbol == input.LastIndexOf('@'))
            {
                return ValidationResult.Success;
            }

            return new ValidationResult(GetErrorMessage());
        }

        protected override string GetErrorMessage()
        {
            return "L'indirizzo email non è valido";
        }

        public override void AddValidation(ClientModelValidationContext context)
        {
            context.Attributes.Add("data-val-custom-email", GetErrorMessage());
            context.Attributes.Add("data-val-custom-email-validationcallback", "email");
        }
    }
}
