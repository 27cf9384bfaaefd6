/*
 * Limits a string to the Value entries of ValoriAmmessi.Preferenze.RicercaArticolo, using the
 * check and message of StringRangeAttribute. The list is read again on each use of
 * AllowableValues, and the client is given the "ricercaArticoloValue" callback.
 */
using Microsoft.AspNetCore.Mvc.ModelBinding.Validation;
using System.Linq;

namespace Lanterex
{
    public class RicercaArticoloValueAttribute : StringRangeAttribute
    {
        public override object[] AllowableValues
        {
            get
            {
                return ValoriAmmessi.Preferenze.RicercaArticolo.Select(x => x.Value).ToArray();
            }
        }

        public override void AddValidation(ClientModelValidationContext context)
        {
            context.Attributes.Add("data-val-custom-ricercaarticolovalue", GetErrorMessage());
            context.Attributes.Add("data-val-custom-ricercaarticolovalue-validationcallback", "ricercaArticoloValue");
        }
    }
}
