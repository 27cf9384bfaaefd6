/*
 * Serves any MediaFile subtype through its bulk path only. Add, Delete, Get, List, Update,
 * Distinct and NewInstance all throw NotSupportedException, leaving DeleteAll and GetAllAsArchive
 * as the working calls. Both build "{CustomerEntryPoint}/{CompanyId}/{segment}/bulk" from the
 * segment registered for the concrete T. Each closed type, such as
 * MediaFileService<SomeMediaFile>, therefore targets its own path.
 */
using System.Collections.Generic;
using System.Threading.Tasks;

namespace Lanterex
{
    public class MediaFileService<T> : CompanyServiceBase<T> where T : MediaFile
    {
        public async Task<Response> DeleteAll(RequestSettings settings = null)
        {
            // Init request settings
            settings ??= Configuration.RequestSettings;

            // Validate request settings
            RequestHelpers.ValidateRequestSettings(settings);

            Response response = await ResponseHelpers.PrepareResponse(await RestClient.Delete(BulkOperationsUri(settings), settings.TokenAuthentication));
            // Removal by token prefix happens only when caching is enabled and the delete
            // succeeded.
            if (Configuration.CacheEnabled && response.IsSuccess) CacheService.RemoveWithPrefix(settings.TokenAuthentication.Token);
            return response;
        }

        /// <summary>
        /// Unlike the XML service's GetAllAsArchive, this returns an untyped Response from
        /// PrepareResponse rather than a FileResponse.
        /// </summary>
        public async Task<Response> GetAllAsArchive(RequestSettings settings = null)
        {
            // Init request settings
            settings ??= Configuration.RequestSettings;

            // Validate request settings
            RequestHelpers.ValidateRequestSettings(settings);

            return await ResponseHelpers.PrepareResponse(await RequestHelpers.PerformGetRequest(BulkOperationsUri(settings), settings.TokenAuthentication, treatAsFile: true));
        }

        private static string Endpoint(int companyId) => $"{RequestHelpers.CustomerEntryPoint}/{companyId}/{Configuration.Endpoints[typeof(T)]}";

        private static System.Uri BulkOperationsUri(RequestSettings settings) => new System.Uri(settings.BaseAddress, $"{Endpoint(settings.CompanyId)}/bulk");

        /// <summary>
        /// These overrides throw on every call, including calls made through a
        /// CompanyServiceBase&lt;T&gt; reference.
        /// </summary>
        public override Task<Response<T>> Add(T instance, RequestSettings settings = null) => throw new System.NotSupportedException();
        
        public override Task<Response<T>> Delete(int id, RequestSettings settings = null) => throw new System.NotSupportedException();
        
        public override Task<Response<T>> Get(int id, ExpandOptions<T> options = null, bool refresh = false, RequestSettings settings = null) => throw new System.NotSupportedException();
        
        public override Task<Response<List<T>>> List(ListOptions<T> options = null, bool refresh = false, RequestSettings settings = null) => throw new System.NotSupportedException();
        
        public override Task<Response<T>> Update(T instance, RequestSettings settings = null) => throw new System.NotSupportedException();
        
        public override Task<Response<List<DistinctPropertyGroup>>> Distinct(DistinctOptions options, bool refresh = false, RequestSettings settings = null) => throw new System.NotSupportedException();

        public override Task<Response<T>> NewInstance(RequestSettings settings = null) => throw new System.NotSupportedException();
    }
}
