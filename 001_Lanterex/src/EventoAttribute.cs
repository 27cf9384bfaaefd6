/*
 * Validates an event subscription against Eventi.Available. A single string must be one of the
 * listed names, and a collection passes only if the text of every item is listed. Null and values
 * of any other type fail.
 */
using System.Collections;
using System.ComponentModel.DataAnnotations;

namespace Lanterex
{
    /// <summary>
    /// Possibili valori per eventi:
    /// . *
    /// . {Entità}.{Operazione}
    /// </summary>
    public class EventoAttribute : ValidationAttributeBase
    {
        protected override string GetErrorMessage()
        {
            // The message lists all the allowed names, about 90 entries, so it is long.
            return "Valori consentiti: '" + string.Join("', '", Eventi.Available) + "'";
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

            var sValue = value as string;
            if (sValue != null)
                return Eventi.Available.Contains(sValue);

            // A null item becomes null through ?. and fails, because Available holds no null. An
            // empty collection passes.
            if (value is IEnumerable ie)
            {
                foreach (var item in ie)
                    if (!Eventi.Available.Contains(item?.ToString()))
                        return false;
                return true;
            }

            return false;
        }
    }
}
