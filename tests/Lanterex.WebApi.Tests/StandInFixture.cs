using Lanterex.WebApi;
using Microsoft.AspNetCore.Builder;
using Xunit;

namespace Lanterex.WebApi.Tests;

/// <summary>
/// Hosts the web API stand-in in this process on its loopback ports, logs in with the seeded
/// account and sets the library's Configuration for every test of the collection.
/// </summary>
public sealed class StandInFixture : IAsyncLifetime
{
    private WebApplication _app;

    public async Task InitializeAsync()
    {
        _app = StandIn.Build(new[] { "--Logging:LogLevel:Default=Warning" });
        await _app.StartAsync();
        Configuration.SetMode(ExecutionMode.Local);
        Configuration.SetApiKey("tests-api-key");
        Configuration.SetApplicationId("Lanterex.WebApi.Tests");
        Configuration.HttpMessageHandler = new HttpClientHandler
        {
            ServerCertificateCustomValidationCallback = (_, certificate, _, _) => certificate?.Thumbprint == StandIn.Certificate.Thumbprint
        };
        var (login, token) = await SessionManager.Login(StandIn.UserName, StandIn.Password);
        Configuration.RequestSettings = new RequestSettings { BaseAddress = login.Result.BaseAddress, TokenAuthentication = new TokenAuthentication { Token = token }, CompanyId = 1 };
    }

    public async Task DisposeAsync() => await _app.StopAsync();

    /// <summary>
    /// The shared settings with one value changed.
    /// </summary>
    public static RequestSettings With(Action<RequestSettings> change)
    {
        var s = Configuration.RequestSettings;
        var copy = new RequestSettings { BaseAddress = s.BaseAddress, CompanyId = s.CompanyId, TokenAuthentication = new TokenAuthentication { Token = s.TokenAuthentication.Token } };
        change(copy);
        return copy;
    }
}

[CollectionDefinition("stand-in")]
public class StandInCollection : ICollectionFixture<StandInFixture>
{
}
