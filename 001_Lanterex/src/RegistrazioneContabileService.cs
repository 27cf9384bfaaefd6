/*
 * Adds a server-side validation run for RegistrazioneContabile over one year, returning the list
 * of validation results.
 */
using System.Collections.Generic;
using System.Threading.Tasks;

namespace Lanterex
{
    public class RegistrazioneContabileService : CompanyServiceBase<RegistrazioneContabile>
    {
        /// <summary>
        /// The year is placed in the query without any check and no body is posted. On success,
        /// cache entries prefixed with the token are removed, whether or not
        /// Configuration.CacheEnabled is set.
        /// </summary>
        public async Task<Response<List<RegistrazioneContabileValidationResult>>> Validate(int year, RequestSettings settings = null)
        {
            // Init request settings
            settings ??= Configuration.RequestSettings;

            // Validate request settings
            RequestHelpers.ValidateRequestSettings(settings);

            // Perform request
            Response<List<RegistrazioneContabileValidationResult>> response = (await
                ResponseHelpers.PrepareResponse<List<RegistrazioneContabileValidationResult>>(await RestClient.Post(
                new System.Uri(settings.BaseAddress,
                $"{RequestHelpers.CustomerEntryPoint}/{settings.CompanyId}/{Configuration.Endpoints[typeof(RegistrazioneContabile)]}/validate?year={year}"),
                settings.TokenAuthentication))).Response;

            // Return response
            if (response.IsSuccess) CacheService.RemoveWithPrefix(settings.TokenAuthentication.Token);
            return response;
        }
    }
}
