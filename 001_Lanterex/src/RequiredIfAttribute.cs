/*
 * Makes a property required when another property of the same object, named in the constructor,
 * has a value. That other property counts as empty only when it is a null string or a decimal
 * zero. The display name of the validated property is stored before the message is built. On the
 * server it comes from the validation context; for the client it comes from the model metadata.
 */
using Microsoft.AspNetCore.Mvc.ModelBinding.Validation;
using System;
using System.ComponentModel.DataAnnotations;
using System.Reflection;

namespace Lanterex
{
    // uso: [RequiredIf("OtherProp")]

    public class RequiredIfAttribute : ValidationAttributeBase
    {
        public string OtherProperty { get; private set; }
        private string ValidatingProperty { get; set; }

        protected override string GetErrorMessage()
        {
            return "'" + this.ValidatingProperty + "' è richiesto in quanto '" + this.OtherProperty + "' è valorizzato.";
        }

        public RequiredIfAttribute(string otherProperty)
        {
            OtherProperty = otherProperty;
        }

        protected override ValidationResult IsValid(object value, ValidationContext validationContext)
        {
            if (validationContext == null)
                throw new ArgumentNullException(nameof(validationContext));

            // This must be set before GetErrorMessage runs, because the message reads it.
            this.ValidatingProperty = validationContext.DisplayName;

            // A name that matches no property throws an exception instead of failing validation.
            PropertyInfo otherProperty = validationContext.ObjectType.GetProperty(OtherProperty);
            if (otherProperty == null)
                throw new ArgumentException(nameof(OtherProperty));

            object otherValue = otherProperty.GetValue(validationContext.ObjectInstance);
            // Only string and decimal properties can count as empty. For any other type, including
            // decimal? and int?, the value is required whatever the other property holds.
            if (otherProperty.PropertyType == typeof(string) && otherValue == null)
                return ValidationResult.Success;
            if (otherProperty.PropertyType == typeof(decimal) && (decimal)otherValue == 0.0M)
                return ValidationResult.Success;

            // The value passes when it is not null and, if it is a string, not empty.
            // Whitespace-only text such as " " passes.
            return ((value != null) && (!(value is string) || ((string)value).Length > 0)) ?
                    ValidationResult.Success : new ValidationResult(GetErrorMessage());
        }

        public override void AddValidation(ClientModelValidationContext context)
        {
            this.ValidatingProperty = context.ModelMetadata.GetDisplayName();
            context.Attributes.Add("data-val-custom-requiredif", GetErrorMessage());
            // The callback is JavaScript source text that calls requiredIf with the other
            // property's name placed inside quotes.
            context.Attributes.Add("data-val-custom-requiredif-validationcallback", "function(options) {\r\n" +
                "                    return requiredIf(options, '" + OtherProperty + "');                    \r\n" +
                "                }");
        }
    }
}
