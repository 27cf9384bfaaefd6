using Microsoft.AspNetCore.Mvc.ModelBinding.Validation;
using System.ComponentModel.DataAnnotations;

namespace Lanterex
{
    public class PasswordMatchAttribute: ValidationAttributeBase
    {
        /// <summary>
        /// These names are both shown in the message and reported as the member names of the
        /// failure.
        /// </summary>
        private readonly string[] _fields = { "Password", "Conferma password" };

        protected override string GetErrorMessage()
        {
            return "I valori di " + string.Join(", ", _fields) + " devono coincidere";
        }

        protected override ValidationResult IsValid(object value, ValidationContext validationContext)
        {
            // The attribute sits on ConfirmPassword, so the object being validated is compared.
            if (IsValid(validationContext.ObjectInstance))
                return ValidationResult.Success;
            else
                return new ValidationResult(GetErrorMessage(), _fields);
        }

        /// <summary>
        /// Takes the AccountConfirmPassword object; any other type throws on the cast, and so does
        /// null.
        /// </summary>
        public override bool IsValid(object value)
        {
            var account = (AccountConfirmPassword)value;
            return account.Password == account.ConfirmPassword;
        }

        public override void AddValidation(ClientModelValidationContext context)
        {
            context.Attributes.Add("data-val-custom-passwordmatch", GetErrorMessage());
            context.Attributes.Add("data-val-custom-passwordmatch-validationcallback", "passwordMatch");
        }
    }
}
