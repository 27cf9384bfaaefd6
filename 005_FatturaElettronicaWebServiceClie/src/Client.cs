/*
 * Runs create, read, replace and delete calls for any item type T through a WebApiBox helper,
 * which uses the DataSources map to pick the endpoint for each type. Each public method first
 * copies the client's current settings and two identity headers onto the helper. It then awaits
 * one helper operation and stores the helper's Response for the caller to inspect.
 */
using Boxroom.Rest;
using Boxroom.Core;
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using FatturaElettronica.WebService.Core;
using Boxroom.Rest.WebApi;
using System.Net.Http;

namespace FatturaElettronica.WebService.Client
{
    public class Client
    {
        public Uri BaseAddress { get; set; } = new Uri("http://localhost.com:5000/");
        public Dictionary<Type, string> DataSources { get; set; } = FatturaElettronica.WebService.Core.Endpoint.Map;
        public HttpClient HttpClient { get; set; } = new HttpClient();
        private WebApiBox RestBox { get; set; } = new WebApiBox();
        /// <summary>
        /// Holds only the response of the most recent completed call, and only code in the same
        /// assembly can set it.
        /// </summary>
        public HttpResponseMessage Response { get; internal set; }

        public Guid ApiKey { get; set; }
        public Guid ClientId { get; set; }

        /// <summary>
        /// Runs at the start of each public call, so property changes made between calls take
        /// effect on the next request.
        /// </summary>
        private void SetRepositoryProperties()
        {
            RestBox.BaseAddress = BaseAddress;
            RestBox.DataSources = DataSources;
            RestBox.HttpClient = HttpClient;
            // The header dictionary is rebuilt on every call from the current ApiKey and ClientId
            // values.
            RestBox.Headers = new Dictionary<string, string>() { { "X-Api-Key", ApiKey.ToString() }, { "X-Client-Id", ClientId.ToString() } };
        }

        public async Task Delete<T>(string id)
        {
            SetRepositoryProperties();

            await RestBox.Delete<T>(id);
            Response = RestBox.Response;
        }

        public async Task<List<T>> Download<T>()
        {
            SetRepositoryProperties();

            return await PerformDownload<T>();
        }

        public async Task<List<T>> Download<T>(DateTime ifModifiedSince)
        {
            SetRepositoryProperties();

            // The date reaches Find only through this options object.
            var options = new RestFindOptions<T>()
            {
                IfModifiedSince = ifModifiedSince
            };

            return await PerformDownload<T>(options);
        }

        /// <summary>
        /// Options stays null for the unfiltered download overload.
        /// </summary>
        private async Task<List<T>> PerformDownload<T>(RestFindOptions<T> options = null)
        {
            var items = await RestBox.Find<T>(options);
            Response = RestBox.Response;
            return items;
        }

        public async Task<T> Download<T>(string id)
        {
            SetRepositoryProperties();

            var item = await RestBox.Get<T>(id);
            Response = RestBox.Response;
            return item;
        }

        public async Task Replace<T>(T item)
        {
            SetRepositoryProperties();

            await RestBox.Replace<T>(item);
            Response = RestBox.Response;
        }

        public async Task<List<T>> Upload<T>(List<T> items)
        {
            SetRepositoryProperties();

            // The caller receives the list that Insert returns, not the list that was passed in.
            var newItems = await RestBox.Insert<T>(items);
            Response = RestBox.Response;
            return newItems;
        }
    }
}
