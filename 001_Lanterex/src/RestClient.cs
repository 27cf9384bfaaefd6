/*
 * Sends HTTP requests to the service. Each public verb method checks its arguments, gets a fresh
 * HttpClient from PreparedClient and returns the raw HttpResponseMessage without inspecting the
 * status; callers pass it to ResponseHelpers. PreparedClient reads Configuration on every call for
 * the handler, API key and application id, so a change there applies to the next request. It then
 * sets the identification, Accept and authentication headers on the new client.
 */
using System;
using System.Net.Http;
using System.Reflection;
using System.Text;
using System.Text.Json;
using System.Threading.Tasks;

namespace Lanterex
{
    /// <summary>
    /// Represents a http client rest
    /// </summary>
    public static class RestClient
    {
        /// <summary>
        /// Name and version of this library's assembly, sent on every request as the User-Agent
        /// product token.
        /// </summary>
        private static readonly string AgentName;
        private static readonly Version AgentVersion;
        private static readonly System.Net.Http.Headers.MediaTypeWithQualityHeaderValue MediaType;
        /// <summary>
        /// Created once and reused by every client built over it; PreparedClient passes false for
        /// disposeHandler, so disposing a client does not close this handler or its pooled
        /// connections.
        /// </summary>
        private static readonly HttpMessageHandler SharedHandler = new HttpClientHandler();

        /// <summary>
        /// The default timeout is 100 seconds. It is read each time a client is built, so a change
        /// applies to later requests, except one that gives its own timeout.
        /// </summary>
        public static TimeSpan Timeout { get; set; } = new TimeSpan(0, 0, 100);

        /// <summary>
        /// Assembly metadata and the Accept value are read once, on first use of the class, before
        /// any client is built.
        /// </summary>
        static RestClient()
        {
            AgentName = typeof(RestClient).Assembly.GetName().Name;
            AgentVersion = typeof(RestClient).Assembly.GetName().Version;
            MediaType = new System.Net.Http.Headers.MediaTypeWithQualityHeaderValue("application/json");
        }

        /// <summary>
        /// A new HttpClient is built for each request over one shared handler, so connections are
        /// pooled: Configuration.HttpMessageHandler when set, else a handler of this class.
        /// </summary>
        private static HttpClient PreparedClient(IAuthentication authentication, TimeSpan? timeout = null)
        {
            // The timeout is the per-call value when given, else Timeout; for example, an upload
            // posted with TimeSpan.FromMinutes(5) gets five minutes while other calls keep the
            // 100-second default.
            var httpClient = Configuration.HttpMessageHandler != null ? new HttpClient(Configuration.HttpMessageHandler) : new HttpClient(SharedHandler, false);
            httpClient.Timeout = timeout ?? Timeout;

            // Both the API key and the application id are required. A missing one throws
            // ApplicationException before any request is sent, so every verb method fails the same
            // way when setup is incomplete.
            var apiKey = Configuration.GetApiKey();
            if (apiKey == null)
                throw new System.ApplicationException("The API Key has not been set. Use the Configuration.SetApiKey method in order to set it.");
            // TryAddWithoutValidation adds the value as given, without header-format checks.
            httpClient.DefaultRequestHeaders.TryAddWithoutValidation(ApiKeyHeaderName, apiKey);
            
            var applicationId = Configuration.GetApplicationId();
            if (applicationId == null)
                throw new System.ApplicationException("The ApplicationId has not been set. Use the Configuration.SetApplicationId method in order to set it.");
            httpClient.DefaultRequestHeaders.TryAddWithoutValidation(ApplicationIdHeaderName, applicationId);
            
            httpClient.DefaultRequestHeaders.UserAgent.Add(new System.Net.Http.Headers.ProductInfoHeaderValue(AgentName, AgentVersion.ToString()));
            httpClient.DefaultRequestHeaders.Accept.Remove(MediaType);
            httpClient.DefaultRequestHeaders.Accept.Add(MediaType);
            // Authorization is set only by the cases below. An authentication of another type, or
            // the null that the entity Post accepts, leaves the request without an Authorization
            // header.
            httpClient.DefaultRequestHeaders.Remove("Authorization");
            
            switch (authentication)
            {
                // The license key and the bearer token are added independently, so a token
                // authentication carrying only a LicenseKey sends that header and no
                // Authorization.
                case TokenAuthentication tokenAuthentication:
                    if(tokenAuthentication.LicenseKey != null)
                        httpClient.DefaultRequestHeaders.TryAddWithoutValidation(LicenseKeyHeaderName, tokenAuthentication.LicenseKey);
                    if (tokenAuthentication.Token != null)
                        httpClient.DefaultRequestHeaders.Authorization =
                            new System.Net.Http.Headers.AuthenticationHeaderValue("Bearer", tokenAuthentication.Token);
                    break;
                // The credentials are joined as "user:password", encoded as UTF-8 and then as
                // Base64; for example, user "a" with password "b" gives "Basic YTpi".
                case BasicAuthentication basicAuthentication:
                    httpClient.DefaultRequestHeaders.Authorization =
                        new System.Net.Http.Headers.AuthenticationHeaderValue("Basic",
                            System.Convert.ToBase64String(
                                System.Text.Encoding.UTF8.GetBytes(($"{basicAuthentication.UserName}:{basicAuthentication.Password}"))));
                    break;
            }

            return httpClient;
        }

        /// <summary>
        /// Delete, Head and Get reject a null authentication, unlike the entity and body-less Post.
        /// </summary>
        public static async Task<HttpResponseMessage> Delete(Uri uri, IAuthentication authentication)
        {
            if (uri == null) throw new ArgumentNullException(nameof(uri));
            if (authentication == null) throw new ArgumentNullException(nameof(authentication));

            return await PreparedClient(authentication).DeleteAsync(uri);
        }

        public static async Task<HttpResponseMessage> Head(Uri uri, IAuthentication authentication)
        {
            if (uri == null) throw new ArgumentNullException(nameof(uri));
            if (authentication == null) throw new ArgumentNullException(nameof(authentication));

            // HEAD is sent through SendAsync with an explicit method; the reply carries headers
            // but no body.
            var request = new HttpRequestMessage(HttpMethod.Head, uri);
            return await PreparedClient(authentication).SendAsync(request);
        }

        public static async Task<HttpResponseMessage> Get(Uri uri, IAuthentication authentication)
        {
            if (uri == null) throw new ArgumentNullException(nameof(uri));
            if (authentication == null) throw new ArgumentNullException(nameof(authentication));

            return await PreparedClient(authentication).GetAsync(uri);
        }

        /// <summary>
        /// Multipart upload. It is the only method that takes a per-call timeout, which it passes
        /// to PreparedClient.
        /// </summary>
        public static async Task<HttpResponseMessage> Post(Uri uri, byte[] data, string fileName, IAuthentication authentication, TimeSpan? timeout = null)
        {
            if (uri == null) throw new ArgumentNullException(nameof(uri));
            if (data == null) throw new ArgumentNullException(nameof(data));
            if (fileName == null) throw new ArgumentNullException(nameof(fileName));
            if (authentication == null) throw new ArgumentNullException(nameof(authentication));

            var httpClient = PreparedClient(authentication, timeout);
            using (var content = new MultipartFormDataContent())
            using (var fileContent = new ByteArrayContent(data))
            {
                // The file part itself is labelled multipart/form-data and added under the form
                // field "file", with fileName as its file name.
                fileContent.Headers.ContentType = System.Net.Http.Headers.MediaTypeHeaderValue.Parse("multipart/form-data");
                content.Add(fileContent, "file", fileName);
                // The using blocks dispose the content only after the awaited send has returned
                // the response.
                return await httpClient.PostAsync(uri, content);
            }
        }

        /// <summary>
        /// Authentication is optional here; with null, the request carries only the API key,
        /// application id, User-Agent and Accept headers, as in AccountService's password-reset
        /// calls.
        /// </summary>
        public static async Task<HttpResponseMessage> Post(Uri uri, object entity, IAuthentication authentication = null)
        {
            if (uri == null) throw new ArgumentNullException(nameof(uri));
            if (entity == null) throw new ArgumentNullException(nameof(entity));

            var httpClient = PreparedClient(authentication);
            // Serializing through object uses the entity's runtime type with default options, so
            // property names are sent exactly as declared.
            var content = new StringContent(JsonSerializer.Serialize(entity));

            // Replacing the content type drops the charset parameter that StringContent had set;
            // the body stays UTF-8.
            content.Headers.ContentType = new System.Net.Http.Headers.MediaTypeHeaderValue("application/json");
            return await httpClient.PostAsync(uri, content);
        }

        /// <summary>
        /// POST with no body; authentication is not checked, and PostAsync with null content sends
        /// an empty request body.
        /// </summary>
        public static async Task<HttpResponseMessage> Post(Uri uri, IAuthentication authentication)
        {
            if (uri == null) throw new ArgumentNullException(nameof(uri));

            return await PreparedClient(authentication).PostAsync(uri, null);
        }

        /// <summary>
        /// Same as the multipart Post but with PUT, and always with the default Timeout.
        /// </summary>
        public static async Task<HttpResponseMessage> Put(Uri uri, byte[] data, string fileName, IAuthentication authentication)
        {
            if (uri == null) throw new ArgumentNullException(nameof(uri));
            if (data == null) throw new ArgumentNullException(nameof(data));
            if (fileName == null) throw new ArgumentNullException(nameof(fileName));
            if (authentication == null) throw new ArgumentNullException(nameof(authentication));

            var httpClient = PreparedClient(authentication);
            using (var content = new MultipartFormDataContent())
            using (var fileContent = new ByteArrayContent(data))
            {
                fileContent.Headers.ContentType = System.Net.Http.Headers.MediaTypeHeaderValue.Parse("multipart/form-data");
                content.Add(fileContent, "file", fileName);
                return await httpClient.PutAsync(uri, content);
            }
        }

        /// <summary>
        /// Unlike the entity Post, this requires a non-null authentication.
        /// </summary>
        public static async Task<HttpResponseMessage> Put(Uri uri, object entity, IAuthentication authentication)
        {
            if (uri == null) throw new ArgumentNullException(nameof(uri));
            if (entity == null) throw new ArgumentNullException(nameof(entity));
            if (authentication == null) throw new ArgumentNullException(nameof(authentication));

            var httpClient = PreparedClient(authentication);
            var content = new StringContent(JsonSerializer.Serialize(entity));

            content.Headers.ContentType = new System.Net.Http.Headers.MediaTypeHeaderValue("application/json");
            return await httpClient.PutAsync(uri, content);
        }

        /// <summary>
        /// Custom header names that PreparedClient uses for the application id, API key and license
        /// key.
        /// </summary>
        public static string ApplicationIdHeaderName => "X-Lanterex20-ApplicationId";
        public static string ApiKeyHeaderName => "X-Lanterex20-ApiKey";
        public static string LicenseKeyHeaderName => "X-Lanterex20-LicenseKey";
    }
}
