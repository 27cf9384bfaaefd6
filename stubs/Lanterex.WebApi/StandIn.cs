// Stand-in for the real Lanterex20 web API, not the real service: it hosts the admin API on
// https://localhost:5001/api/ (ExecutionMode.Local's address) and the customer API on CustomerUrl
// (https://localhost:5002/ unless set), both over a certificate made for localhost at start.
using System.Net;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Text.Json;
using System.Text.Json.Serialization;
using Microsoft.AspNetCore.Authorization;

namespace Lanterex.WebApi;

/// <summary>
/// Builds and runs the stand-in: certificate, the two listeners, the header and token checks and
/// the routes.
/// </summary>
public static class StandIn
{
    /// <summary>
    /// The seeded account, so that a new user can log in.
    /// </summary>
    public const string UserName = "demo.user", Password = "Lanterex20!";

    public static readonly Uri AdminUrl = new("https://localhost:5001/");

    /// <summary>
    /// The public part of the certificate is written here at start, so that a caller can trust it.
    /// </summary>
    public static string CertificateFile => Path.Combine(Path.GetTempPath(), "lanterex-webapi-localhost.cer");

    /// <summary>
    /// Bodies are PascalCase with enums as integers, as the library sends them.
    /// </summary>
    public static readonly JsonSerializerOptions Json = new() { PropertyNameCaseInsensitive = true, ReferenceHandler = ReferenceHandler.IgnoreCycles };

    public static X509Certificate2 Certificate { get; private set; }

    /// <summary>
    /// Mails the stand-in "sends" (password reset links); they are also written to the log.
    /// </summary>
    public static List<string> Mails { get; } = new();

    public static async Task Main(string[] args) => await Build(args).RunAsync();

    public static WebApplication Build(string[] args)
    {
        var builder = WebApplication.CreateBuilder(args);
        var customerUrl = new Uri(builder.Configuration["CustomerUrl"] ?? "https://localhost:5002/");
        Certificate ??= MakeCertificate();
        File.WriteAllBytes(CertificateFile, Certificate.Export(X509ContentType.Cert));
        builder.WebHost.ConfigureKestrel(k =>
        {
            k.ListenLocalhost(AdminUrl.Port, o => o.UseHttps(Certificate));
            k.ListenLocalhost(customerUrl.Port, o => { if (customerUrl.Scheme == "https") o.UseHttps(Certificate); });
        });
        var app = builder.Build();
        var db = new Db(customerUrl);
        var gate = new SemaphoreSlim(1);

        app.UseRouting();
        app.Use(async (c, next) =>
        {
            try
            {
                if (string.IsNullOrEmpty(c.Request.Headers[RestClient.ApiKeyHeaderName]) || string.IsNullOrEmpty(c.Request.Headers[RestClient.ApplicationIdHeaderName]))
                    throw new ApiError(401, "API key and application id are required");
                await gate.WaitAsync();
                try
                {
                    if (c.GetEndpoint()?.Metadata.GetMetadata<IAllowAnonymous>() == null)
                    {
                        var auth = c.Request.Headers.Authorization.ToString();
                        if (!auth.StartsWith("Bearer ") || !db.Tokens.TryGetValue(auth[7..], out var accountId))
                            throw new ApiError(401, "A valid bearer token is required");
                        c.Items["account"] = db.Find<Account>(0, accountId);
                    }
                    await next(c);
                }
                finally { gate.Release(); }
            }
            catch (Exception e) when (!c.Response.HasStarted && e is ApiError or JsonException)
            {
                var error = e as ApiError ?? new ApiError(400, "The body is not valid JSON", e.Message);
                await Problem(error.Status, error.Message, error.Detail, error.Errors, error.Overridable).ExecuteAsync(c);
            }
        });

        var admin = app.MapGroup("api/v2").RequireHost($"*:{AdminUrl.Port}");
        AdminApi.Map(admin, db);
        var customer = app.MapGroup("api/v2").RequireHost($"*:{customerUrl.Port}");
        CustomerApi.Map(customer, db);
        app.MapFallback(() => Problem(404, "No such route"));
        return app;
    }

    /// <summary>
    /// Failures answer a ProblemDetails body, the library's own type.
    /// </summary>
    public static IResult Problem(int status, string title, string detail = null, IDictionary<string, string[]> errors = null, bool overridable = false) =>
        Results.Json(new ProblemDetails { Status = status, Title = title, Detail = detail, Errors = errors ?? new Dictionary<string, string[]>(), Overridable = overridable }, Json, "application/problem+json", status);

    public static IResult Ok(object value, int status = 200) => Results.Json(value, Json, statusCode: status);

    private static X509Certificate2 MakeCertificate()
    {
        using var rsa = RSA.Create(2048);
        var request = new CertificateRequest("CN=localhost", rsa, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1);
        var names = new SubjectAlternativeNameBuilder();
        names.AddDnsName("localhost");
        names.AddIpAddress(IPAddress.Loopback);
        names.AddIpAddress(IPAddress.IPv6Loopback);
        request.CertificateExtensions.Add(names.Build());
        request.CertificateExtensions.Add(new X509EnhancedKeyUsageExtension(new OidCollection { new Oid("1.3.6.1.5.5.7.3.1") }, false));
        using var certificate = request.CreateSelfSigned(DateTimeOffset.Now.AddDays(-1), DateTimeOffset.Now.AddYears(1));
        return X509CertificateLoader.LoadPkcs12(certificate.Export(X509ContentType.Pfx), null);
    }
}

/// <summary>
/// Thrown by a route to answer a ProblemDetails with the given status.
/// </summary>
public sealed class ApiError(int status, string title, string detail = null) : Exception(title)
{
    public int Status { get; } = status;
    public string Detail { get; } = detail;
    public IDictionary<string, string[]> Errors { get; init; }
    public bool Overridable { get; init; }
}
