/*
 * Validates a foreign-key id, which must be greater than 0. Null passes only when the property's
 * type is nullable. On each server-side validation, reflection reads the property's type and
 * stores the result in Required, which GetErrorMessage and IsValid(object) then read.
 */
using Microsoft.AspNetCore.Mvc.ModelBinding.Validation;
using System;
using System.ComponentModel.DataAnnotations;

namespace Lanterex
{
  public class RelatedIdAttribute : ValidationAttributeBase
  {
    public Boolean Required { get; set; }

    protected override string GetErrorMessage()
    {
        return "Il valore deve essere " + (Required ? "indicato e " : "") + " maggiore di 0.";
    }

    protected override ValidationResult IsValid(object value, ValidationContext validationContext)
    {
        // Determina se la proprietà è nullable.
        var type = validationContext.ObjectType.GetProperty(validationContext.MemberName).PropertyType;
        // GetUnderlyingType returns null for a non-nullable type such as int, so Required becomes
        // true; for int? it becomes false. The setting stays on the attribute instance after this
        // call.
        this.Required = Nullable.GetUnderlyingType(type) == null;

        if (IsValid(value))
            return ValidationResult.Success;
        else
            return new ValidationResult(GetErrorMessage());
    }

    public override bool IsValid(object value)
    {
        if (value == null)
            return !Required;

        // Convert.ToInt32 throws for text that is not a number and for values outside the int
        // range.
        return Convert.ToInt32(value) > 0;
    }

    public override void AddValidation(ClientModelValidationContext context)
    {
        context.Attributes.Add("data-val-custom-idattribute", GetErrorMessage());
        context.Attributes.Add("data-val-custom-idattribute-validationcallback", "idAttribute");
    }
  }
}
