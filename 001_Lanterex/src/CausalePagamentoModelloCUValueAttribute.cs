/*
 * Restricts a value to the Value entries of ValoriAmmessi.Preferenze.CausalePagamentoModelloCU,
 * using the check inherited from StringRangeAttribute. It adds data attributes that hand browser
 * validation to a named callback.
 */
using Microsoft.AspNetCore.Mvc.ModelBinding.Validation;
using System.Linq;

namespace Lanterex
{
    public class CausalePagamentoModelloCUValueAttribute : StringRangeAttribute
    {
        public override object[] AllowableValues => ValoriAmmessi.Preferenze.CausalePagamentoModelloCU.Select(x => x.Value).ToArray();

        public override void AddValidation(ClientModelValidationContext context)
        {
            context.Attributes.Add("data-val-custom-causalepagamentomodellocuvalue", GetErrorMessage());
            context.Attributes.Add("data-val-custom-causalepagamentomodellocuvalue-validationcallback", "causalePagamentoModelloCUValue");
        }
    }
}
