/*
 * Exercises library helpers: IBAN splitting, signed event parsing, connection reuse in RestClient,
 * the shared CacheService under concurrent use, and account code formatting.
 */
using System.Net;
using System.Net.Sockets;
using System.Security.Cryptography;
using System.Text;
using Xunit;

namespace Lanterex.Tests;

public class UtilsTests
{
    [Fact]
    public void Bank_coordinates_from_an_iban()
    {
        // Lowercase is accepted; the tuple holds ABI, CAB, account number and CIN letter, taken
        // from their fixed positions in an Italian IBAN.
        Assert.Equal(("05428", "11101", "000000123456", "X"), BankCoordinates.FromIban("it60x0542811101000000123456"));
        Assert.Throws<InvalidOperationException>(() => BankCoordinates.FromIban("DE89370400440532013000"));
        // Only the check digits differ from the valid IBAN above, so this one fails its checksum;
        // the German IBAN fails earlier with another exception type.
        Assert.Throws<ArgumentException>(() => BankCoordinates.FromIban("IT61X0542811101000000123456"));
    }

    /// <summary>
    /// Builds the header ConstructEvent expects: t with Unix seconds and, under the version key,
    /// the lowercase hex HMAC-SHA256 of "{t}.{json}" keyed with the secret.
    /// </summary>
    static string Sign(string json, DateTime when, string secret, string version = "v2")
    {
        var ts = new DateTimeOffset(when).ToUnixTimeSeconds().ToString();
        var hash = HMACSHA256.HashData(Encoding.ASCII.GetBytes(secret), Encoding.ASCII.GetBytes(ts + "." + json));
        return $"t={ts},{version}={Convert.ToHexString(hash).ToLower()}";
    }

    [Fact]
    public void Construct_event_checks_the_signature_and_reads_the_object()
    {
        var json = """{"Id":7,"Type":"Articolo.created","ApiVersion":"2","Object":{"Id":3,"Codice":"A1","Nome":"Vite"}}""";

        var evento = Utils.ConstructEvent(json, Sign(json, DateTime.UtcNow, "segreto"), "segreto");
        Assert.Equal("Articolo.created", evento.Type);
        Assert.Equal("A1", Assert.IsType<Articolo>(evento.Object).Codice);

        // A wrong secret, a timestamp six minutes old and a v1 scheme are each rejected.
        Assert.Throws<ApplicationException>(() => Utils.ConstructEvent(json, Sign(json, DateTime.UtcNow, "altro"), "segreto"));
        Assert.Throws<ApplicationException>(() => Utils.ConstructEvent(json, Sign(json, DateTime.UtcNow.AddMinutes(-6), "segreto"), "segreto"));
        Assert.Throws<ApplicationException>(() => Utils.ConstructEvent(json, Sign(json, DateTime.UtcNow, "segreto", "v1"), "segreto"));
    }

    [Fact]
    public async Task Requests_without_a_handler_share_one_connection()
    {
        Configuration.SetApiKey("tests-api-key");
        Configuration.SetApplicationId("Lanterex.Tests");
        // Port 0 yields a free port, released at once so HttpListener can take it.
        var free = new TcpListener(IPAddress.Loopback, 0);
        free.Start();
        var uri = new Uri($"http://127.0.0.1:{((IPEndPoint)free.LocalEndpoint).Port}/");
        free.Stop();
        using var listener = new HttpListener();
        listener.Prefixes.Add(uri.ToString());
        listener.Start();
        var clientPorts = new HashSet<int>();
        // Each request is answered and closed before the next starts, so one remote port across
        // three requests means the client reused a single TCP connection.
        for (var i = 0; i < 3; i++)
        {
            var request = RestClient.Get(uri, new TokenAuthentication());
            var context = await listener.GetContextAsync();
            clientPorts.Add(context.Request.RemoteEndPoint.Port);
            context.Response.Close();
            await request;
        }
        Assert.Single(clientPorts);
    }

    [Fact]
    public async Task Cache_keys_added_and_removed_from_many_threads()
    {
        var added = new Task[20000];
        Parallel.For(0, added.Length, i =>
        {
            added[i] = CacheService.GetOrAddAsync($"parallel-{i % 50}-{i}", () => Task.FromResult(new HttpResponseMessage()));
            // Removals race with adds; the trailing dash keeps the prefix parallel-1- from
            // matching keys under parallel-10-.
            if (i % 10 == 0) CacheService.RemoveWithPrefix($"parallel-{i % 50}-");
        });
        await Task.WhenAll(added);
        CacheService.RemoveWithPrefix("parallel-");
        Assert.DoesNotContain(CacheService.Keys, k => k.StartsWith("parallel-"));
    }

    [Fact]
    public void Conto_raw_to_conto()
    {
        Assert.Equal("1.20.333", Utils.ContoRawToConto("    1   20  333"));
        Assert.Null(Utils.ContoRawToConto(null));
    }
}
