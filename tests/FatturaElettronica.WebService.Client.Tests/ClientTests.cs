/*
 * Runs Client against a service that StandIn.Build starts on a free loopback port before each test
 * and disposes after it, so each test begins with an empty store. Tests upload Fattura records,
 * then check ids, downloads by date and by id, replace and delete, the key headers, and the
 * Response property, which holds the service's last answer.
 */
using System.Net;
using System.Net.Sockets;
using FatturaElettronica.WebService.Core;
using Microsoft.AspNetCore.Builder;
using Xunit;

namespace FatturaElettronica.WebService.Client.Tests
{
    /// <summary>
    /// Minimal record sent through Client; Id is left empty on upload and filled from the service's
    /// answer.
    /// </summary>
    public class Fattura
    {
        public string Id { get; set; }
        public string Numero { get; set; }
    }

    /// <summary>Each test runs Client against its own stand-in service on a loopback port.</summary>
    public class ClientTests : IAsyncLifetime
    {
        private WebApplication service;
        private Client client;

        public async Task InitializeAsync()
        {
            // Endpoint.Map is a shared static table, so the name for Fattura is set again before
            // each service and client is built.
            Endpoint.Map[typeof(Fattura)] = "fatture";
            // Port 0 lets the operating system pick a free port; service.Urls reports the bound
            // address only after StartAsync, so the client is created after it.
            service = StandIn.Build(["--urls", "http://127.0.0.1:0"]);
            await service.StartAsync();
            // The trailing slash keeps relative routes under the base address.
            client = new Client { BaseAddress = new Uri(service.Urls.First() + "/"), ApiKey = Guid.NewGuid(), ClientId = Guid.NewGuid() };
        }

        public async Task DisposeAsync() => await service.DisposeAsync();

        private Task<List<Fattura>> Upload(params string[] numeri) =>
            client.Upload(numeri.Select(n => new Fattura { Numero = n }).ToList());

        [Fact]
        public async Task Upload_answers_the_records_with_their_ids()
        {
            var uploaded = await Upload("1/2025", "2/2025");

            Assert.Equal(["1/2025", "2/2025"], uploaded.Select(f => f.Numero));
            Assert.All(uploaded, f => Assert.False(string.IsNullOrEmpty(f.Id)));
            Assert.NotEqual(uploaded[0].Id, uploaded[1].Id);
            Assert.Equal(HttpStatusCode.OK, client.Response.StatusCode);
        }

        [Fact]
        public async Task Download_gets_all_those_modified_since_and_one_by_id()
        {
            // Waits for the next whole second, e.g. 700 ms from 12:00:00.300, so 1/2025 and since
            // share one second and the 1100 ms pause puts 2/2025 in a later one that
            // If-Modified-Since can tell apart.
            await Task.Delay(1000 - DateTime.Now.Millisecond);
            await Upload("1/2025");
            var since = DateTime.Now; // the second of 1/2025: If-Modified-Since counts whole seconds
            await Task.Delay(1100);
            var later = (await Upload("2/2025"))[0];

            Assert.Equal(["1/2025", "2/2025"], (await client.Download<Fattura>()).Select(f => f.Numero));
            Assert.Equal(["2/2025"], (await client.Download<Fattura>(since)).Select(f => f.Numero));
            Assert.Equal("2/2025", (await client.Download<Fattura>(later.Id)).Numero);
        }

        [Fact]
        public async Task Replace_and_delete_change_what_is_stored()
        {
            var uploaded = await Upload("1/2025", "2/2025");

            uploaded[0].Numero = "1/2025 bis";
            await client.Replace(uploaded[0]);
            await client.Delete<Fattura>(uploaded[1].Id);

            Assert.Equal(HttpStatusCode.NoContent, client.Response.StatusCode);
            var left = Assert.Single(await client.Download<Fattura>());
            Assert.Equal((uploaded[0].Id, "1/2025 bis"), (left.Id, left.Numero));
            // A missing id gives null rather than an exception, and Response keeps the 404.
            Assert.Null(await client.Download<Fattura>(uploaded[1].Id));
            Assert.Equal(HttpStatusCode.NotFound, client.Response.StatusCode);
        }

        [Fact]
        public async Task Headers_are_rebuilt_from_the_keys_and_Response_holds_each_answer()
        {
            var apiKey = client.ApiKey;
            // Guid.Empty counts as no key: the call returns null with 401 in Response, which shows
            // the headers are rebuilt from the properties on every call.
            client.ApiKey = Guid.Empty;
            Assert.Null(await client.Download<Fattura>());
            Assert.Equal(HttpStatusCode.Unauthorized, client.Response.StatusCode);

            client.ApiKey = apiKey;
            Assert.Empty(await client.Download<Fattura>());
            Assert.Equal(HttpStatusCode.OK, client.Response.StatusCode);

            client.ClientId = Guid.Empty;
            Assert.Null(await client.Download<Fattura>());
            Assert.Equal(HttpStatusCode.Unauthorized, client.Response.StatusCode);
        }

        [Fact]
        public async Task Settings_are_copied_before_each_call_and_a_failed_call_keeps_Response()
        {
            await Upload("1/2025");

            // Points Fattura at another data source, where nothing was uploaded, so the empty list
            // shows the setting is read on this call.
            client.DataSources = new Dictionary<Type, string> { [typeof(Fattura)] = "altre" };
            Assert.Empty(await client.Download<Fattura>());
            var answer = client.Response;

            // Binding port 0 and stopping at once gives a port with nothing listening, so the next
            // call fails to connect.
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            var closedPort = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            client.BaseAddress = new Uri($"http://127.0.0.1:{closedPort}/");
            await Assert.ThrowsAsync<HttpRequestException>(() => client.Download<Fattura>());
            // The failed call throws and leaves Response as the previous answer.
            Assert.Same(answer, client.Response);
        }
    }
}
