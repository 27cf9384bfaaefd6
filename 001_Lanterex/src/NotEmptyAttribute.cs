/*
 * Requires a list with at least one element. Null fails, and a value that is not an IList throws
 * instead of failing.
 */
using System;
using System.Collections;
using System.ComponentModel.DataAnnotations;

namespace Lanterex
{
    public class NotEmptyAttribute: ValidationAttributeBase
    {
        protected override string GetErrorMessage()
        {
            return "Almeno un elemento deve essere presente.";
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
                return false;

            // A property that is not a list makes validation throw an exception instead of
            // producing a message. Arrays and List<T> both implement IList, so they are accepted.
            if( !(value is IList) )
                throw new ArgumentException("Attributo applicabile a proprietà di tipo IList.");

            var list = value as IList;
            return list.Count > 0;
        }
    }
}
