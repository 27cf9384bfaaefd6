/*
 * Accepts null or a value whose text equals one of AllowableValues. Subclasses supply the list by
 * overriding that property.
 */
using Microsoft.AspNetCore.Mvc.ModelBinding.Validation;
using System.ComponentModel.DataAnnotations;
using System.Linq;

namespace Lanterex
{
  public class StringRangeAttribute : ValidationAttributeBase
  {
    public virtual object[] AllowableValues { get; set; }

    protected override ValidationResult IsValid(object value, ValidationContext validationContext)
    {
            if (value == null)
                return ValidationResult.Success;

            // value.ToString() is compared with each allowed value using default equality. Only
            // string entries can match, and the match is case-sensitive.
            if (!AllowableValues.Contains(value.ToString()))
                return new ValidationResult(GetErrorMessage());

            return ValidationResult.Success;
        }

    protected override string GetErrorMessage()
    {
        // For example, the allowed values "M" and "F" give "Valori consentiti: M, F.".
        return "Valori consentiti: " + string.Join(", ", AllowableValues) + ".";
    }

    public override void AddValidation(ClientModelValidationContext context)
    {
        context.Attributes.Add("data-val-custom-stringrange", GetErrorMessage());
        context.Attributes.Add("data-val-custom-stringrange-validationcallback", "stringRange");
    }
  }
}
