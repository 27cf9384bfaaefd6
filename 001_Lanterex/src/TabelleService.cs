/*
 * Fetches the whole list for any Tabella subtype with one GET on the path registered for that
 * type, with no paging or filter options.
 */
using System.Collections.Generic;
using System.Net.Http;
using System.Threading.Tasks;

namespace Lanterex
{
    public class TabelleService
    {
        /// <summary>
        /// The type argument picks the endpoint, so GetTabella&lt;X&gt;() uses
        /// Configuration.Endpoints[typeof(X)], and the entire body is parsed as List&lt;X&gt;.
        /// </summary>
        public async Task<Response<List<T>>> GetTabella<T>(RequestSettings settings = null) where T : Tabella
        {
            // Init request settings
            settings ??= Configuration.RequestSettings;

            // Validate request settings
            RequestHelpers.ValidateRequestSettings(settings);

            // Fire request
            HttpResponseMessage httpResponseMessage = await RestClient.Get(new System.Uri(settings.BaseAddress,
                $"{RequestHelpers.CustomerEntryPoint}/{settings.CompanyId}/{Configuration.Endpoints[typeof(T)]}"), settings.TokenAuthentication);

            // Return response
            return (await ResponseHelpers.PrepareResponse<List<T>>(httpResponseMessage)).Response;
        }
    }
}
