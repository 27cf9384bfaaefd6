/*
 * Checks the whole object being validated, not the decorated value, and passes if at least one of
 * five role properties is set. A property counts as set when it is a true bool or any other
 * non-null value. The properties are read by reflection on validationContext.ObjectInstance, so
 * the model type must declare properties with these exact names. A failure is reported against the
 * decorated member, and data attributes hand the same check to a client callback.
 */
using Microsoft.AspNetCore.Mvc.ModelBinding.Validation;
using System;
using System.ComponentModel.DataAnnotations;
using System.Linq;
using System.Reflection;

namespace Lanterex
{
    public class AnagraficaTypeRequiredAttribute : ValidationAttributeBase
    {
        /// <summary>
        /// The names come from nameof on Anagrafica, and they are looked up by the same names on
        /// whatever type is being validated.
        /// </summary>
        private readonly string[] _fields = new string[] { nameof(Anagrafica.Cliente), nameof(Anagrafica.Fornitore), nameof(Anagrafica.Agente), nameof(Anagrafica.CapoArea), nameof(Anagrafica.Vettore) };

        protected override string GetErrorMessage()
        {
            return "È necessario indicare almeno uno tra " + string.Join(", ", _fields);
        }

        protected override ValidationResult IsValid(object value, ValidationContext validationContext)
        {
            // The loop returns at the first property that is set. For example, with Cliente =
            // false and Fornitore = true it succeeds on the second pass, and any later names are
            // never looked up.
            foreach (var field in _fields)
            {
                var member = validationContext.ObjectType.GetProperty(field);
                // A property missing from the model type throws instead of failing validation.
                // This only happens for names the loop reaches before it finds a set property.
                if (member == null) { throw new ArgumentException(field); }
                var control = member.GetValue(validationContext.ObjectInstance);

                if (control is bool)
                {
                    if ((bool)control)
                    {
                        return ValidationResult.Success;
                    }
                }
                else if (control != null)
                {
                    return ValidationResult.Success;
                }
            }

            // Passing the member name ties the error to the decorated field, so it is shown next
            // to that field and not as an object-level error.
            return new ValidationResult(GetErrorMessage(), new[] { validationContext.MemberName });
        }

        public override void AddValidation(ClientModelValidationContext context)
        {
            context.Attributes.Add("data-val-custom-anagraficaType", GetErrorMessage());
            context.Attributes.Add("data-val-custom-anagraficaType-validationcallback", "anagraficaTypeRequired");
        }
    }
}
