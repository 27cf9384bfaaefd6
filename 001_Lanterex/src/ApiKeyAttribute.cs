/*
 * Accepts a missing value or any text that parses as a GUID, and reports one fixed message
 * otherwise. The contextual IsValid calls the simple overload, so both ways of validating agree.
 * AddValidation emits the matching client-side attributes.
 */
using Microsoft.AspNetCore.Mvc.ModelBinding.Validation;
using System;
using System.ComponentModel.DataAnnotations;

namespace Lanterex
{
    public class ApiKeyAttribute : ValidationAttributeBase
    {
        protected override string GetErrorMessage()
        {
            return "Il valore non è valido";
        }

        protected override ValidationResult IsValid(object value, ValidationContext validationContext)
        {
            if (IsValid(value))
            {
                return ValidationResult.Success;
            }
            return new ValidationResult(GetErrorMessage());
        }

        public override bool IsValid(object value)
        {
            // Null counts as valid, which keeps the property optional. Text such as "abc" fails,
            // while anything Guid.TryParse accepts passes, whether or not it has hyphens or
            // braces.
            return value == null || Guid.TryParse(value.ToString(), out _);
        }

        public override void AddValidation(ClientModelValidationContext context)
        {
            // The client script must register its rule under exactly these attribute and callback
            // names for browser validation to run.
            context.Attributes.Add("data-val-custom-apykey", GetErrorMessage());
            context.Attributes.Add("data-val-custom-apykey-validationcallback", "apyKey");
        }
    }
}
