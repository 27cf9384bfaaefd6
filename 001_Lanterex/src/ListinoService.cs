/*
 * Replaces the parameterless NewInstance with one that requests a new Listino for a given
 * TipoListino.
 */
using System;
using System.Net.Http;
using System.Threading.Tasks;

namespace Lanterex
{
    public class ListinoService : CompanyServiceBase<Listino>
    {
        public override Task<Response<Listino>> NewInstance(RequestSettings settings = null) => throw new NotSupportedException("You shuold use the alternative NewInstance overload instead.");

        /// <summary>
        /// tipoListino is sent as its integer value and is not checked. Unlike the Documento
        /// version, there is no None test, so any enum value, including an undefined cast, reaches
        /// the server.
        /// </summary>
        public async Task<Response<Listino>> NewInstance(TipoListino tipoListino, RequestSettings settings = null)
        {
            // Init request settings
            settings ??= Configuration.RequestSettings;

            // Validate request settings
            RequestHelpers.ValidateRequestSettings(settings);

            // Fire request
            HttpResponseMessage httpResponseMessage = await RestClient.Get(
                new Uri(settings.BaseAddress, $"{RequestHelpers.CustomerEntryPoint}/{settings.CompanyId}/{Lanterex.Configuration.Endpoints[typeof(Listino)]}/new?TipoListino={Convert.ToInt32(tipoListino)}"), settings.TokenAuthentication);

            // Return response.
            return (await ResponseHelpers.PrepareResponse<Listino>(httpResponseMessage)).Response;
        }
    }
}
