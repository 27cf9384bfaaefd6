/*
 * Accepts null or a value whose text is a dotted IPv4 address with four parts, each from 0 to 255.
 * IPv6 addresses, host names and ports fail.
 */
using Microsoft.AspNetCore.Mvc.ModelBinding.Validation;
using System.ComponentModel.DataAnnotations;
using System.Text.RegularExpressions;

namespace Lanterex
{
    public class IpAddressAttribute: ValidationAttributeBase
    {
        protected override string GetErrorMessage()
        {
            return "Il valore non è un indirizzo IP valido";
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
                return true;

            return Regex.IsMatch(value.ToString(), @"^((25[0-5]|2[0-4][0-9]|[01]?[0-9][0-9]?)\.){3}(25[0-5]|2[0-4][0-9]|[01]?[0-9][0-9]?)$");
        }
    }
}
