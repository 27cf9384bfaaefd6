/*
 * Checks that a value's text form is one of AccountRoles.AllowedClientValues. The check runs on
 * the server through IsValid and in the browser through data attributes that name a client
 * callback. Both sides use the same message, which lists the allowed values.
 */
using Microsoft.AspNetCore.Mvc.ModelBinding.Validation;
using System.ComponentModel.DataAnnotations;
using System.Linq;

namespace Lanterex
{
    public class AccountRoleAttribute : ValidationAttributeBase
    {
        protected override string GetErrorMessage()
        {
            return "Valori consentiti: " + string.Join(", ", AccountRoles.AllowedClientValues);
        }

        protected override ValidationResult IsValid(object value, ValidationContext validationContext)
        {
            // A null value fails. Any other value is compared by its ToString text, so a value
            // passes only if that text exactly matches one of the entries.
            if (value != null && AccountRoles.AllowedClientValues.Contains(value.ToString()))
            {
                return ValidationResult.Success;
            }
            return new ValidationResult(GetErrorMessage());
        }

        public override void AddValidation(ClientModelValidationContext context)
        {
            context.Attributes.Add("data-val-custom-accountrole", GetErrorMessage());
            context.Attributes.Add("data-val-custom-accountrole-validationcallback", "accountRole");
        }
    }
}
