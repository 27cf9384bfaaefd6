/*
 * Replaces the parameterless NewInstance with one that asks the server for a new Indirizzo linked
 * to a given anagraficaId, sent as a query parameter.
 */
using System;
using System.Net.Http;
using System.Threading.Tasks;

namespace Lanterex
{
    public class IndirizzoService : CompanyServiceBase<Indirizzo>
    {
        public override Task<Response<Indirizzo>> NewInstance(RequestSettings settings = null) => throw new NotSupportedException($"Use the alternative {nameof(NewInstance)} overload.");
        /// <summary>
        /// The settings are validated with false as the second argument, unlike the other calls
        /// shown. An anagraficaId of 0 passes the check and only negative values are rejected, so
        /// ".../new?AnagraficaId=0" can be sent.
        /// </summary>
        public async Task<Response<Indirizzo>> NewInstance(int anagraficaId, RequestSettings settings = null)
        {
            // Init request settings
            settings ??= Configuration.RequestSettings;

            // Validate request settings
            RequestHelpers.ValidateRequestSettings(settings, false);

            // Validate arguments
            if (anagraficaId < 0) throw new ArgumentOutOfRangeException(nameof(anagraficaId));

            // Fire request
            HttpResponseMessage httpResponseMessage = await RestClient.Get(
                new Uri(settings.BaseAddress, $"{RequestHelpers.CustomerEntryPoint}/{settings.CompanyId}/{Lanterex.Configuration.Endpoints[typeof(Indirizzo)]}/new?AnagraficaId={anagraficaId}"), settings.TokenAuthentication);

            // Return response.
            return (await ResponseHelpers.PrepareResponse<Indirizzo>(httpResponseMessage)).Response;
        }
    }
}
