using System;
using System.Threading.Tasks;
using System.Net.Http;

namespace Lanterex
{
    /// <summary>
    /// A set of helpers and extension methods for manipulating request and response objects.
    /// </summary>
    public static class RequestHelpers
    {
        /// <summary>
        /// Gets the entrypoint of the customer api
        /// </summary>
        public static string CustomerEntryPoint
        {
            // The customer API path carries a "api/v" prefix, while the admin path below has only
            // "v".
            get { return $"api/v{Configuration.ApiVersion}"; }
        }

        /// <summary>
        /// Gets the entrypoint of the admin api
        /// </summary>
        public static string AdminEntryPoint
        {
            get { return $"v{Configuration.AdminApiVersion}"; }
        }

        public static async Task<HttpResponseMessage> PerformHeadRequest(Uri uri,
            TokenAuthentication tokenAuthentication, bool refresh = false)
        {
            return await ResolveGetter(uri, tokenAuthentication, refresh, true)();
        }

        /// <summary>
        /// A file (treatAsFile) is always fetched again, as with refresh.
        /// </summary>
        public static async Task<HttpResponseMessage> PerformGetRequest(Uri uri,
            TokenAuthentication tokenAuthentication, bool refresh = false, bool treatAsFile = false)
        {
            return await ResolveGetter(uri, tokenAuthentication, refresh || treatAsFile)();
        }

        private static Func<Task<HttpResponseMessage>> ResolveGetter(Uri uri,
            TokenAuthentication tokenAuthentication, bool refresh, bool headRequest = false)
        {
            // With caching off, every call hits the network and refresh has no effect.
            if (Configuration.CacheEnabled == false)
                return async () =>
                {
                    HttpResponseMessage result;
                    if (headRequest)
                        result = await RestClient.Head(uri, tokenAuthentication);
                    else
                        result = await RestClient.Get(uri, tokenAuthentication);
                    return result;
                };

            // The key combines the token with the full URI, so different users never share cached
            // responses. A HEAD request has its own key, so a GET to the same URI never gets its
            // bodiless response.
            var key = $"{tokenAuthentication.Token}-{(headRequest ? "HEAD-" : "")}{uri}";

            // The entry is evicted now, when the getter is built, so the next call fetches again
            // and caches the new result.
            if (refresh)
                CacheService.Remove(key);

            return async () =>
            {
                // The HttpResponseMessage object itself is cached, so later hits return that same
                // instance.
                return await CacheService.GetOrAddAsync(key,
                    async () =>
                    {
                        HttpResponseMessage result;
                        if (headRequest)
                            result = await RestClient.Head(uri, tokenAuthentication);
                        else
                            result = await RestClient.Get(uri, tokenAuthentication);
                        return result;
                    });
            };
        }

        /// <summary>
        /// Basic credentials take precedence: when they are present, the token is not checked at
        /// all.
        /// </summary>
        public static void ValidateRequestSettings(RequestSettings settings, bool authOnly = false)
        {
            // basic authentication settings exists?
            if (settings.BasicAuthentication == null)
            {
                // token authentication settings exists?
                if (settings.TokenAuthentication == null)
                    throw new ArgumentNullException("TokenAuthentication");

                if (settings.TokenAuthentication.Token == null)
                    throw new ArgumentNullException("Token");
            }
            else
            {
                if (settings.BasicAuthentication.UserName == null)
                    throw new ArgumentNullException("UserName");

                if (settings.BasicAuthentication.Password == null)
                    throw new ArgumentNullException("Password");
            }

            // authentication calls does not required base address
            if (authOnly)
                return;

            if (settings.BaseAddress == null)
                throw new ArgumentNullException("BaseAddress");
        }
    }
}
