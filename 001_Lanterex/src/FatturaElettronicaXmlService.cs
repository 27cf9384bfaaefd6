/*
 * Wraps the calls under the company's FatturaElettronicaXml endpoint: SDI exchange, XML export and
 * import, stylesheet application, archive transfers, attachment listing and bulk deletion. Every
 * method resolves and validates the settings, builds its URI through Endpoint or
 * BulkOperationsUri, and sends the request through RestClient or RequestHelpers.PerformGetRequest.
 * ResponseHelpers then turns the HttpResponseMessage into a typed Response, an untyped Response or
 * a FileResponse. The single "/bulk" path serves three verbs: POST for archive upload, GET for
 * full archive download and DELETE for removing everything. Only the two calls that change stored
 * data, the archive upload and the bulk delete, clear token-prefixed cache entries, and only on
 * success with caching enabled.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Http;
using System.Threading;
using System.Threading.Tasks;

namespace Lanterex
{
    public class FatturaElettronicaXmlService : CompanyServiceBase<FatturaElettronicaXml>
    {
        /// <summary>
        /// exportOptions is not null-checked and is posted as the body to "/sdi/upload".
        /// </summary>
        public async Task<Response<FatturaElettronicaUploadResult>> SdiUpload(FatturaElettronicaExportOptions exportOptions, RequestSettings settings = null)
        {
            // Init request settings
            settings ??= Configuration.RequestSettings;

            // Validate request settings
            RequestHelpers.ValidateRequestSettings(settings);

            // Fire request
            HttpResponseMessage httpResponseMessage = await RestClient.Post(new Uri(settings.BaseAddress, $"{Endpoint(settings.CompanyId)}/sdi/upload"), exportOptions, settings.TokenAuthentication);

            // Init response
            return (await ResponseHelpers.PrepareResponse<FatturaElettronicaUploadResult>(httpResponseMessage)).Response;
        }

        /// <summary>
        /// POSTs with no body to "/sdi/download". The result is parsed as
        /// FatturaElettronicaImportResult, the same type that XmlImport returns.
        /// </summary>
        public async Task<Response<FatturaElettronicaImportResult>> SdiDownload(RequestSettings settings = null)
        {
            // Init request settings
            settings ??= Configuration.RequestSettings;

            // Validate request settings
            RequestHelpers.ValidateRequestSettings(settings);

            // Fire request
            HttpResponseMessage httpResponseMessage = await RestClient.Post(new Uri(settings.BaseAddress, $"{Endpoint(settings.CompanyId)}/sdi/download"), settings.TokenAuthentication);
            return (await ResponseHelpers.PrepareResponse<FatturaElettronicaImportResult>(httpResponseMessage)).Response;
        }

        /// <summary>
        /// The validationoverride=true query is added only when settings.ValidationOverride is
        /// true. The switch therefore comes from the settings object, not from a parameter, and
        /// applies to every export made with those settings.
        /// </summary>
        public async Task<Response<FatturaElettronicaExportResult>> XmlExport(FatturaElettronicaExportOptions exportOptions, RequestSettings settings = null)
        {
            // Init request settings
            settings ??= Configuration.RequestSettings;

            // Validate request settings
            RequestHelpers.ValidateRequestSettings(settings);

            // Fire request
            HttpResponseMessage httpResponseMessage = await RestClient.Post(new Uri(settings.BaseAddress, $"{Endpoint(settings.CompanyId)}/export" + (settings.ValidationOverride ? "?validationoverride=true" : "")), exportOptions, settings.TokenAuthentication);
            return (await ResponseHelpers.PrepareResponse<FatturaElettronicaExportResult>(httpResponseMessage)).Response;
        }

        /// <summary>
        /// Imports invoice XML as described by the options; the token from PrepareResponse is
        /// discarded.
        /// </summary>
        public async Task<Response<FatturaElettronicaImportResult>> XmlImport(FatturaElettronicaImportOptions importOptions, RequestSettings settings = null)
        {
            // Init request settings
            settings ??= Configuration.RequestSettings;

            // Validate request settings
            RequestHelpers.ValidateRequestSettings(settings);

            // Fire request
            HttpResponseMessage httpResponseMessage = await RestClient.Post(new Uri(settings.BaseAddress, $"{Endpoint(settings.CompanyId)}/import"), importOptions, settings.TokenAuthentication);
            return (await ResponseHelpers.PrepareResponse<FatturaElettronicaImportResult>(httpResponseMessage)).Response;
        }

        /// <summary>
        /// A null transformData throws before any request. The result is an untyped Response,
        /// because no result type is given to PrepareResponse.
        /// </summary>
        public async Task<Response> ApplyStyleSheet(FatturaElettronicaXmlStyleSheetData transformData, RequestSettings settings = null)
        {
            // Init request settings
            settings ??= Configuration.RequestSettings;

            // Validate request settings
            RequestHelpers.ValidateRequestSettings(settings);

            // Validate parameters
            if (transformData == null) throw new ArgumentNullException(nameof(transformData));

            // Fire request
            HttpResponseMessage httpResponseMessage = await RestClient.Post(new Uri(settings.BaseAddress, $"{Endpoint(settings.CompanyId)}/stylesheet"), transformData, settings.TokenAuthentication);
            return await ResponseHelpers.PrepareResponse(httpResponseMessage);
        }

        /// <summary>
        /// A null path throws ArgumentNullException and a nonexistent file throws
        /// FileNotFoundException, both before the file is read or sent.
        /// </summary>
        public async Task<Response> AddManyAsArchive(string filePath, RequestSettings settings = null)
        {
            // Init request settings
            settings ??= Configuration.RequestSettings;

            // Validate request settings
            RequestHelpers.ValidateRequestSettings(settings);

            // Validate parameters
            if (filePath == null) throw new ArgumentNullException(nameof(filePath));
            // File.Exists also returns false for a directory or a path the process cannot access,
            // so those cases surface as FileNotFoundException too.
            if (!File.Exists(filePath)) throw new FileNotFoundException(filePath);
            // The authentication captured here is used both for the upload and for the cache
            // prefix, so both refer to the same token.
            TokenAuthentication authentication = settings.TokenAuthentication;

            // Read file. We are currently loading the entire file into memory.
            // This may lead to an OOM error when trying to upload big files when memory is limited.
            byte[] fileBytes = File.ReadAllBytes(filePath);

            // fire the request
            // A large archive can take longer than the client timeout, so no limit applies to this
            // upload; RestClient.Timeout is left as it is for the other calls.
            HttpResponseMessage httpResponseMessage = await RestClient.Post(BulkOperationsUri(settings), fileBytes, Path.GetFileName(filePath), authentication, Timeout.InfiniteTimeSpan);

            // Get response
            Response response = await ResponseHelpers.PrepareResponse(httpResponseMessage);
            // The cache is cleared only when caching is enabled and the upload succeeded. Removal
            // is by token prefix, so entries cached under other tokens remain.
            if (Configuration.CacheEnabled && response.IsSuccess) CacheService.RemoveWithPrefix(authentication.Token);
            return response;
        }

        /// <summary>
        /// The file name is placed directly as the last path segment with treatAsFile set. The
        /// content comes back as an untyped Response, unlike GetAllAsArchive, which returns a
        /// FileResponse.
        /// </summary>
        public async Task<Response> GetAsXml(string fileName, RequestSettings settings = null)
        {
            // Init request settings
            settings ??= Configuration.RequestSettings;

            // Validate request settings
            RequestHelpers.ValidateRequestSettings(settings);

            HttpResponseMessage httpResponseMessage = await RequestHelpers.PerformGetRequest(new Uri(settings.BaseAddress, $"{Endpoint(settings.CompanyId)}/{fileName}"), settings.TokenAuthentication, treatAsFile: true);
            return await ResponseHelpers.PrepareResponse(httpResponseMessage);
        }

        /// <summary>
        /// The date-range options are posted, unchecked, to "/archivebydaterange", and the outcome
        /// is an untyped Response.
        /// </summary>
        public async Task<Response> GetManyAsArchiveByDateRange(FatturaElettronicaXmlGetAsArchiveByDateRangeOptions byDateRangeOptions, RequestSettings settings = null)
        {
            // Init request settings
            settings ??= Configuration.RequestSettings;

            // Validate request settings
            RequestHelpers.ValidateRequestSettings(settings);

            HttpResponseMessage httpResponseMessage = await RestClient.Post(new Uri(settings.BaseAddress, $"{Endpoint(settings.CompanyId)}/archivebydaterange"), byDateRangeOptions, settings.TokenAuthentication);
            return await ResponseHelpers.PrepareResponse(httpResponseMessage);
        }

        /// <summary>
        /// Mirrors the date-range call but posts file-name options to "/archivebyfilename".
        /// </summary>
        public async Task<Response> GetManyAsArchiveByFileName(FatturaElettronicaXmlGetAsArchiveByFileNameOptions byFileNameOptions, RequestSettings settings = null)
        {
            // Init request settings
            settings ??= Configuration.RequestSettings;

            // Validate request settings
            RequestHelpers.ValidateRequestSettings(settings);

            HttpResponseMessage httpResponseMessage = await RestClient.Post(new Uri(settings.BaseAddress, $"{Endpoint(settings.CompanyId)}/archivebyfilename"), byFileNameOptions, settings.TokenAuthentication);
            return await ResponseHelpers.PrepareResponse(httpResponseMessage);
        }

        /// <summary>
        /// The GET on the bulk path is handed to PrepareFileResponse, so this is the one method
        /// here that returns a FileResponse.
        /// </summary>
        public async Task<FileResponse> GetAllAsArchive(RequestSettings settings = null)
        {
            // Init request settings
            settings ??= Configuration.RequestSettings;

            // Validate request settings
            RequestHelpers.ValidateRequestSettings(settings);

            HttpResponseMessage httpResponseMessage = await RequestHelpers.PerformGetRequest(BulkOperationsUri(settings), settings.TokenAuthentication, treatAsFile: true);
            return await ResponseHelpers.PrepareFileResponse(httpResponseMessage);
        }

        /// <summary>
        /// A null fileName is rejected. The response is parsed as a List&lt;AllegatoDocumento&gt;,
        /// although true is passed as PerformGetRequest's third argument, the flag named
        /// treatAsFile in the other calls.
        /// </summary>
        public async Task<Response<List<AllegatoDocumento>>> GetAttachments(string fileName, RequestSettings settings = null)
        {
            // Init request settings
            settings ??= Configuration.RequestSettings;

            // Validate request settings
            RequestHelpers.ValidateRequestSettings(settings);

            // Validate arguments
            if (fileName == null) throw new ArgumentNullException(nameof(fileName));

            // Fire requst
            Uri uri = new Uri(settings.BaseAddress, $"{Endpoint(settings.CompanyId)}/{fileName}/attachments");
            return (await ResponseHelpers.PrepareResponse<List<AllegatoDocumento>>(await RequestHelpers.PerformGetRequest(uri, settings.TokenAuthentication, true))).Response;
        }

        /// <summary>
        /// Issues a DELETE on the bulk path, then clears the cache under the same rule as the
        /// archive upload.
        /// </summary>
        public async Task<Response> DeleteAll(RequestSettings settings = null)
        {
            // Init request settings
            settings ??= Configuration.RequestSettings;

            // Validate request settings
            RequestHelpers.ValidateRequestSettings(settings);

            Response response = await ResponseHelpers.PrepareResponse(await RestClient.Delete(BulkOperationsUri(settings), settings.TokenAuthentication));
            if (Configuration.CacheEnabled && response.IsSuccess) CacheService.RemoveWithPrefix(settings.TokenAuthentication.Token);
            return response;
        }

        /// <summary>
        /// For company 7 this yields "{CustomerEntryPoint}/7/" followed by the segment registered
        /// for FatturaElettronicaXml.
        /// </summary>
        private static string Endpoint(int companyId) => $"{RequestHelpers.CustomerEntryPoint}/{companyId}/{Configuration.Endpoints[typeof(FatturaElettronicaXml)]}";
        
        /// <summary>
        /// The relative path is resolved against BaseAddress by the Uri(Uri, string) constructor.
        /// Standard relative-URI rules apply, so the result depends on whether BaseAddress ends
        /// with a slash and whether the entry point starts with one.
        /// </summary>
        private static Uri BulkOperationsUri(RequestSettings settings) => new Uri(settings.BaseAddress, $"{Endpoint(settings.CompanyId)}/bulk");
    }
}
