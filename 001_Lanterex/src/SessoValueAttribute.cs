/*
 * Limits a string to the Value entries of ValoriAmmessi.Preferenze.Sesso, using the check and
 * message of StringRangeAttribute. The list is read again on each use, and the client is given the
 * "sessoValue" callback.
 */
using Microsoft.AspNetCore.Mvc.ModelBinding.Validation;
using System.Linq;

namespace Lanterex
{
    public class SessoValueAttribute : StringRangeAttribute
    {
        public override object[] AllowableValues
        {
            get
            {
                return ValoriAmmessi.Preferenze.Sesso.Select(x => x.Value).ToArray();
            }
        }

        public override void AddValidation(ClientModelValidationContext context)
        {
            context.Attributes.Add("data-val-custom-sessovalue", GetErrorMessage());
            context.Attributes.Add("data-val-custom-sessovalue-validationcallback", "sessoValue");
        }
    }
}
