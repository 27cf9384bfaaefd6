// Example of the Lanterex client library: logs in on the admin API of ExecutionMode.Local, then
// adds, lists and deletes an Anagrafica of the first company.
// Usage: Lanterex.Example <user name> <password> [api key] [application id]
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using Lanterex;

if (args.Length < 2)
{
    Console.WriteLine("Usage: Lanterex.Example <user name> <password> [api key] [application id]");
    return 2;
}

Configuration.SetMode(ExecutionMode.Local);
Configuration.SetApiKey(args.Length > 2 ? args[2] : "example-api-key");
Configuration.SetApplicationId(args.Length > 3 ? args[3] : "Lanterex.Example");

// The local server's certificate is made for localhost; trust the one it wrote at start, if any.
var certificateFile = Path.Combine(Path.GetTempPath(), "lanterex-webapi-localhost.cer");
if (File.Exists(certificateFile))
{
    var trusted = X509CertificateLoader.LoadCertificateFromFile(certificateFile);
    Configuration.HttpMessageHandler = new HttpClientHandler
    {
        ServerCertificateCustomValidationCallback = (_, certificate, _, errors) => errors == SslPolicyErrors.None || certificate?.Thumbprint == trusted.Thumbprint
    };
}

var (login, token) = await SessionManager.Login(args[0], args[1]);
if (!login.IsSuccess)
{
    Console.WriteLine($"Login failed: {login.ProblemDetails.Status} {login.ProblemDetails.Title}");
    return 1;
}
Console.WriteLine($"Logged in as {login.Result.Account.UserName}; customer API at {login.Result.BaseAddress}");
Configuration.RequestSettings = new RequestSettings { BaseAddress = login.Result.BaseAddress, TokenAuthentication = new TokenAuthentication { Token = token } };

var companies = await new AziendaService().List();
Configuration.RequestSettings.CompanyId = companies.Result.First().Id;
Console.WriteLine($"Company {Configuration.RequestSettings.CompanyId}: {companies.Result.First().Nome}");

var service = new AnagraficaService();
var added = await service.Add(new Anagrafica { RagioneSociale1 = "Rossi Mario S.r.l.", Cliente = true, Stato = true, PartitaIva = "01234567897" });
if (!added.IsSuccess)
{
    Console.WriteLine($"Add failed: {added.ProblemDetails.Title} {string.Join("; ", added.ProblemDetails.Errors.Select(e => $"{e.Key}: {string.Join(" ", e.Value)}"))}");
    return 1;
}
Console.WriteLine($"Added Anagrafica {added.Result.Id}: {added.Result.RagioneSociale1}");

var list = await service.List();
Console.WriteLine($"Listed {list.ReadTotalCount} Anagrafica:");
foreach (var anagrafica in list.Result)
    Console.WriteLine($"  {anagrafica.Id} {anagrafica.RagioneSociale1} {anagrafica.PartitaIva}");

var deleted = await service.Delete(added.Result.Id);
Console.WriteLine(deleted.IsSuccess ? $"Deleted Anagrafica {deleted.Result.Id}" : $"Delete failed: {deleted.ProblemDetails.Title}");
list = await service.List();
Console.WriteLine($"Now {list.ReadTotalCount} Anagrafica");
return deleted.IsSuccess ? 0 : 1;
