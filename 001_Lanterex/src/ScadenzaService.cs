/*
 * Replaces the parameterless NewInstance with one that requests a new Scadenza for a given
 * TipoScadenza.
 */
using System;
using System.Net.Http;
using System.Threading.Tasks;

namespace Lanterex
{
    public class ScadenzaService : CompanyServiceBase<Scadenza>
    {
        public override Task<Response<Scadenza>> NewInstance(RequestSettings settings = null) => throw new NotSupportedException("You should use the alternative NewInstance overload instead.");

        /// <summary>
        /// tipoScadenza is sent as its integer value without any check. There is no None test, so
        /// any enum value, including an undefined cast, is passed to the server.
        /// </summary>
        public async Task<Response<Scadenza>> NewInstance(TipoScadenza tipoScadenza, RequestSettings settings = null)
        {
            // Init request settings
            settings ??= Configuration.RequestSettings;

            // Validate request settings
            RequestHelpers.ValidateRequestSettings(settings);

            // Fire request
            HttpResponseMessage httpResponseMessage = await RestClient.Get(
                new Uri(settings.BaseAddress, $"{RequestHelpers.CustomerEntryPoint}/{settings.CompanyId}/{Lanterex.Configuration.Endpoints[typeof(Scadenza)]}/new?TipoScadenza={Convert.ToInt32(tipoScadenza)}"), settings.TokenAuthentication);

            // Return response.
            return (await ResponseHelpers.PrepareResponse<Scadenza>(httpResponseMessage)).Response;
        }
    }
}
