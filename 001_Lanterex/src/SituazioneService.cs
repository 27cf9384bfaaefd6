/*
 * Reads two report lists, CreditoDebitoMensile and FatturatoMensile, with GET requests. It has no
 * base class and takes its path from the fixed "situazione" segment rather than from
 * Configuration.Endpoints.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;

namespace Lanterex
{
    public class SituazioneService
    {
        private const string ServiceEndpoint = "situazione";

        /// <summary>
        /// No parameters beyond the settings, so the server decides what period the list covers.
        /// </summary>
        public async Task<Response<List<CreditoDebitoMensile>>> CreditoDebitoMensile(RequestSettings settings = null)
        {
            // Init request settings
            settings ??= Configuration.RequestSettings;

            // Validate request settings
            RequestHelpers.ValidateRequestSettings(settings);

            return (await ResponseHelpers.PrepareResponse<List<CreditoDebitoMensile>>(await RestClient.Get(ResourceEndpoint(settings, "creditodebitomensile"), settings.TokenAuthentication))).Response;
        }

        /// <summary>
        /// Monthly turnover.
        /// </summary>
        public async Task<Response<List<FatturatoMensile>>> FatturatoMensile(RequestSettings settings = null)
        {
            // Init request settings
            settings ??= Configuration.RequestSettings;

            // Validate request settings
            RequestHelpers.ValidateRequestSettings(settings);

            return (await ResponseHelpers.PrepareResponse<List<FatturatoMensile>>(await RestClient.Get(ResourceEndpoint(settings, "fatturatomensile"), settings.TokenAuthentication))).Response;
        }

        /// <summary>
        /// For example, finalSegment "fatturatomensile" yields
        /// "{CustomerEntryPoint}/{CompanyId}/situazione/fatturatomensile", resolved against
        /// BaseAddress.
        /// </summary>
        private static Uri ResourceEndpoint(RequestSettings settings, string finalSegment) => new Uri(settings.BaseAddress, $"{RequestHelpers.CustomerEntryPoint}/{settings.CompanyId}/{ServiceEndpoint}/{finalSegment}");
    }
}
