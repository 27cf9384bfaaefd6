// Example: through Client, uploads two records to the web service (or its stand-in), downloads them
// all, one by id, those modified since a time, replaces one and deletes one.
// Usage: dotnet run --project 005_FatturaElettronicaWebServiceClie/example -- http://127.0.0.1:5000/
using FatturaElettronica.WebService.Client;
using FatturaElettronica.WebService.Core;

Endpoint.Map[typeof(Fattura)] = "fatture";
var client = new Client
{
    BaseAddress = new Uri(args.Length > 0 ? args[0] : "http://127.0.0.1:5000/"),
    ApiKey = Guid.NewGuid(),
    ClientId = Guid.NewGuid()
};

void Show(string step, IEnumerable<Fattura> items)
{
    Console.WriteLine($"{step}: {(int)client.Response.StatusCode} {client.Response.StatusCode}");
    foreach (var f in items ?? [])
        Console.WriteLine($"  {f.Id}  {f.Numero}  {f.Data:yyyy-MM-dd}  {f.Importo}");
}

var uploaded = await client.Upload(new List<Fattura>
{
    new() { Numero = "1/2025", Data = new DateTime(2025, 1, 10), Importo = 122.00m },
    new() { Numero = "2/2025", Data = new DateTime(2025, 1, 20), Importo = 610.50m }
});
Show("Upload", uploaded);
Show("Download all", await client.Download<Fattura>());
var second = await client.Download<Fattura>(uploaded[1].Id);
Show($"Download id {uploaded[1].Id}", [second]);

var since = DateTime.Now;
await Task.Delay(1100); // If-Modified-Since counts whole seconds: the change comes in a later second
var first = uploaded[0];
first.Importo = 244.00m;
await client.Replace(first);
Show($"Replace id {first.Id}", []);
Show($"Download modified since {since:HH:mm:ss}", await client.Download<Fattura>(since));

await client.Delete<Fattura>(second.Id);
Show($"Delete id {second.Id}", []);
Show("Download all", await client.Download<Fattura>());

public class Fattura
{
    public string Id { get; set; }
    public string Numero { get; set; }
    public DateTime Data { get; set; }
    public decimal Importo { get; set; }
}
