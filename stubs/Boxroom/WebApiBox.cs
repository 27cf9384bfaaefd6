// Stand-in for Boxroom's WebApiBox (served by no registry), with only the members that
// FatturaElettronica.WebService.Client calls. Each call is one HTTP request with a JSON body to
// BaseAddress + DataSources[typeof(T)] (+ "/" + id), carrying Headers. A record's id is its "Id"
// property. An HTTP error status does not throw: the call answers default and Response holds it.
using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Http;
using System.Net.Http.Json;
using System.Text.Json;
using System.Threading.Tasks;
using Boxroom.Core;

namespace Boxroom.Rest.WebApi
{
    public class WebApiBox
    {
        public Uri BaseAddress { get; set; }
        public Dictionary<Type, string> DataSources { get; set; } = new Dictionary<Type, string>();
        public HttpClient HttpClient { get; set; } = new HttpClient();
        public Dictionary<string, string> Headers { get; set; } = new Dictionary<string, string>();
        public HttpResponseMessage Response { get; private set; }

        /// <summary>Every record of T, or with options.IfModifiedSince those changed after it; null options means all.</summary>
        public Task<List<T>> Find<T>(RestFindOptions<T> options)
        {
            var request = NewRequest<T>(HttpMethod.Get, null);
            request.Headers.IfModifiedSince = options?.IfModifiedSince;
            return Send<List<T>>(request);
        }

        public Task<T> Get<T>(string id)
        {
            return Send<T>(NewRequest<T>(HttpMethod.Get, id));
        }

        public Task Delete<T>(string id)
        {
            return Send<object>(NewRequest<T>(HttpMethod.Delete, id));
        }

        public Task Replace<T>(T item)
        {
            var body = JsonSerializer.SerializeToNode(item, JsonFormat.Options);
            var request = NewRequest<T>(HttpMethod.Put, body["Id"]?.ToString() ?? "");
            request.Content = JsonContent.Create(body, options: JsonFormat.Options);
            return Send<object>(request);
        }

        /// <summary>Sends new records; the service answers them with their ids.</summary>
        public Task<List<T>> Insert<T>(List<T> items)
        {
            var request = NewRequest<T>(HttpMethod.Post, null);
            request.Content = JsonContent.Create(items, options: JsonFormat.Options);
            return Send<List<T>>(request);
        }

        private HttpRequestMessage NewRequest<T>(HttpMethod method, string id)
        {
            var path = DataSources[typeof(T)];
            if (id != null)
                path += "/" + Uri.EscapeDataString(id);
            var request = new HttpRequestMessage(method, new Uri(BaseAddress, path));
            foreach (var header in Headers)
                request.Headers.TryAddWithoutValidation(header.Key, header.Value);
            return request;
        }

        private async Task<TResult> Send<TResult>(HttpRequestMessage request)
        {
            Response = await HttpClient.SendAsync(request);
            if (!Response.IsSuccessStatusCode || Response.StatusCode == HttpStatusCode.NoContent)
                return default;
            return await Response.Content.ReadFromJsonAsync<TResult>(JsonFormat.Options);
        }
    }
}
