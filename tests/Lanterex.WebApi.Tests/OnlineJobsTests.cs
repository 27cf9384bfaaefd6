/*
 * Runs the library's services end to end against the web API that the collection fixture hosts in
 * this process. The fixture sets the shared Configuration, which every service call uses unless a
 * settings argument replaces it. Each test checks either the typed Result or the ProblemDetails
 * and status code on the response. All tests in the collection share one server and its data, and
 * several steps depend on order within a test, such as deleting before reading events or changing
 * a password before logging in with it.
 */
using System.Net;
using System.Text.Json;
using System.Text.RegularExpressions;
using Lanterex.WebApi;
using Xunit;

namespace Lanterex.WebApi.Tests;

/// <summary>
/// The library's online jobs, each through its services against the hosted stand-in.
/// </summary>
[Collection("stand-in")]
public class OnlineJobsTests
{
    /// <summary>
    /// Only the name, the customer flag and the optional note are set. Records built without a note
    /// fall outside the note-filtered queries of the list-options test.
    /// </summary>
    private static Anagrafica NewAnagrafica(string name, string note = null) => new() { RagioneSociale1 = name, Cliente = true, Note = note };

    [Fact]
    public async Task Login_GivesTokenAndCustomerAddress_OrProblemDetailsOnWrongPassword()
    {
        // Login returns the response and the token as separate values. The returned account must
        // come back without its password.
        var (ok, token) = await SessionManager.Login(StandIn.UserName, StandIn.Password);
        Assert.True(ok.IsSuccess);
        Assert.False(string.IsNullOrEmpty(token));
        Assert.Equal(new Uri("https://localhost:5002/"), ok.Result.BaseAddress);
        Assert.Equal(StandIn.UserName, ok.Result.Account.UserName);
        Assert.Null(ok.Result.Account.Password);

        // A wrong password gives a 401 with problem details, and both Result and the token are
        // null.
        var (wrong, noToken) = await SessionManager.Login(StandIn.UserName, "Wrong1!pass");
        Assert.Equal(HttpStatusCode.Unauthorized, wrong.HttpResponseMessage.StatusCode);
        Assert.Equal(401, wrong.ProblemDetails.Status);
        Assert.Null(wrong.Result);
        Assert.Null(noToken);
    }

    [Fact]
    public async Task ErrorPaths_MissingApiKeyThrows_WrongTokenAnswers401()
    {
        // Clearing the API key makes the service throw before any response exists. The finally
        // block restores the key the fixture set, because Configuration is shared by every test in
        // the collection.
        Configuration.SetApiKey(null);
        try { await Assert.ThrowsAsync<ApplicationException>(() => new AnagraficaService().List()); }
        finally { Configuration.SetApiKey("tests-api-key"); }

        // With copies the shared settings and replaces only the token, so the shared settings keep
        // the valid one. refresh: true forces a real request instead of a cached answer.
        var bad = await new AnagraficaService().List(refresh: true, settings: StandInFixture.With(s => s.TokenAuthentication.Token = "not-a-token"));
        Assert.Equal(401, bad.ProblemDetails.Status);
        Assert.Contains("token", bad.ProblemDetails.Title);
        Assert.Equal(401, (await new AccountService().Get(1, refresh: true, settings: StandInFixture.With(s => s.TokenAuthentication.Token = "x"))).ProblemDetails.Status);
    }

    [Fact]
    public async Task Accounts_CrudAndPasswordChangeAndReset()
    {
        var service = new AccountService();
        // NewInstance fetches server defaults, and the role defaults to User.
        var account = (await service.NewInstance()).Result;
        Assert.Equal(AccountRoles.User, account.Role);
        (account.UserName, account.Password, account.EMail) = ("mario.rossi", "Mario1!pass", "mario@localhost");
        var added = await service.Add(account);
        Assert.True(added.IsSuccess);
        var id = added.Result.Id;
        // Adding the same account a second time answers 409.
        Assert.Equal(409, (await service.Add(account)).ProblemDetails.Status);
        added.Result.NomeCognome = "Mario Rossi";
        Assert.True((await service.Update(added.Result)).IsSuccess);
        Assert.Equal("Mario Rossi", (await service.Get(id)).Result.NomeCognome);
        Assert.Contains((await service.List(null)).Result, a => a.UserName == "mario.rossi");

        // A wrong current password gives a 400 whose Errors are keyed by the field name
        // CurrentPassword. The password stays unchanged, so the next call with the original
        // password succeeds.
        var wrong = await service.ChangePassword(new AccountChangePassword { AccountId = id, CurrentPassword = "nope", NewPassword = "Mario2!pass" });
        Assert.Equal(400, wrong.ProblemDetails.Status);
        Assert.True(wrong.ProblemDetails.Errors.ContainsKey("CurrentPassword"));
        Assert.True((await service.ChangePassword(new AccountChangePassword { AccountId = id, CurrentPassword = "Mario1!pass", NewPassword = "Mario2!pass" })).IsSuccess);
        // Logging in with the new password proves the change took effect.
        Assert.True((await SessionManager.Login("mario.rossi", "Mario2!pass")).Response.IsSuccess);

        Assert.True((await service.RequestPasswordReset(new RequestPasswordReset { UserName = "mario.rossi", ReturnUrl = new Uri("https://localhost/reset") })).IsSuccess);
        // The reset token is read from the last mail StandIn captured, taking the word characters
        // after "token=". RequestPasswordReset must therefore have sent that mail before this
        // read.
        var resetToken = Regex.Match(StandIn.Mails.Last(), "token=(\\w+)").Groups[1].Value;
        Assert.True((await service.ValidateResetToken(resetToken)).IsSuccess);
        Assert.Equal(400, (await service.ValidateResetToken("bogus")).ProblemDetails.Status);
        Assert.True((await service.ConfirmPasswordReset(new ConfirmPasswordReset { Token = resetToken, Password = "Mario3!pass" })).IsSuccess);
        // Once the reset is confirmed, the same token no longer validates.
        Assert.False((await service.ValidateResetToken(resetToken)).IsSuccess);
        Assert.True((await SessionManager.Login("mario.rossi", "Mario3!pass")).Response.IsSuccess);

        Assert.True((await service.Delete(id)).IsSuccess);
        // refresh: true makes the 404 come from the server rather than from the earlier cached Get
        // of this id.
        Assert.Equal(404, (await service.Get(id, refresh: true)).ProblemDetails.Status);
    }

    [Fact]
    public async Task CompaniesEventsWebHooks()
    {
        var companies = await new AziendaService().List();
        // The seeded companies are listed in this order, and the first one's Id is then read back
        // by Get.
        Assert.Equal(new[] { "Azienda demo", "Fornitore demo" }, companies.Result.Select(a => a.Nome));
        Assert.Equal("Azienda demo", (await new AziendaService().Get(companies.Result[0].Id)).Result.Nome);

        // Adding and then deleting one record logs a Create event followed by a Delete event. With
        // the descending Id sort the newest comes first, so the Delete is at index 0 and the
        // Create at index 1. refresh: true keeps a cached list from hiding them.
        var added = (await new AnagraficaService().Add(NewAnagrafica("Evento S.r.l."))).Result;
        await new AnagraficaService().Delete(added.Id);
        var options = new ListOptions<Evento>();
        options.AddFilter(e => e.Type, Operator.StartsWith, "Anagrafica.");
        options.AddSort(e => e.Id, Direction.Descending);
        var events = (await new EventoService().List(options, refresh: true)).Result;
        Assert.Equal($"Anagrafica.{Eventi.EventTypes.Delete}", events[0].Type);
        Assert.Equal($"Anagrafica.{Eventi.EventTypes.Create}", events[1].Type);
        Assert.Equal("Evento S.r.l.", Assert.IsType<Anagrafica>(events[1].Object).RagioneSociale1);
        Assert.IsType<Anagrafica>((await new EventoService().Get(events[0].Id)).Result.Object);

        var hooks = new WebHookService();
        // Add returns the stored hook with its Id, which the later Update, List, Delete and Get
        // use.
        var hook = (await hooks.Add(new WebHook { Url = "https://localhost/hook", Enabled = true, Events = new List<string> { "Documento.Emit" } })).Result;
        hook.Description = "emissioni";
        Assert.True((await hooks.Update(hook)).IsSuccess);
        // Single also asserts that exactly one listed hook has this Id.
        Assert.Equal("emissioni", Assert.Single((await hooks.List()).Result, h => h.Id == hook.Id).Description);
        Assert.True((await hooks.Delete(hook.Id)).IsSuccess);
        Assert.Equal(404, (await hooks.Get(hook.Id)).ProblemDetails.Status);
    }

    [Fact]
    public async Task CompanyEntities_ListOptionsDistinctCrudAndValidationOverride()
    {
        var service = new AnagraficaService();
        // A fresh Guid note isolates this test's three records from any other data on the shared
        // server, even across repeated runs.
        var note = Guid.NewGuid().ToString();
        var dates = new[] { new DateTime(2024, 1, 10), new DateTime(2024, 6, 1), new DateTime(2024, 9, 30) };
        var names = new[] { "Alfa S.p.A.", "Beta S.r.l.", "Gamma snc" };
        // Alfa gets Sud, Beta gets Nord and Gamma gets no area.
        var areas = new[] { (await new AreaGeograficaService().Add(new AreaGeografica { Nome = "Sud" })).Result.Id, (await new AreaGeograficaService().Add(new AreaGeografica { Nome = "Nord" })).Result.Id, (int?)null };
        for (var i = 0; i < 3; i++)
        {
            var a = NewAnagrafica(names[i], note);
            (a.DataInserimento, a.Codice, a.AreaGeograficaId) = (dates[i], i == 2 ? null : $"C{i}", areas[i]);
            Assert.True((await service.Add(a)).IsSuccess);
        }

        // The note filter is added before the test-specific change. The results are compared as
        // ordered arrays, and with no sort they come back in insertion order.
        async Task<string[]> Names(Action<ListOptions<Anagrafica>> set)
        {
            var options = new ListOptions<Anagrafica>();
            options.AddFilter(a => a.Note, Operator.EqualTo, note);
            set(options);
            return (await service.List(options)).Result.Select(a => a.RagioneSociale1).ToArray();
        }
        Assert.Equal(names, await Names(_ => { }));
        // EqualTo matches without regard to case, so the lower-case value finds "Beta S.r.l.".
        Assert.Equal(new[] { "Beta S.r.l." }, await Names(o => o.AddFilter(a => a.RagioneSociale1, Operator.EqualTo, "beta s.r.l.")));
        Assert.Equal(new[] { "Alfa S.p.A.", "Gamma snc" }, await Names(o => o.AddFilter(a => a.RagioneSociale1, Operator.NotEqualTo, "Beta S.r.l.")));
        // All date checks pivot on the middle date. For example, LessThan keeps only Alfa,
        // LessThanOrEqualTo keeps names[..2], and GreaterThanOrEqualTo keeps names[1..].
        Assert.Equal(new[] { "Alfa S.p.A." }, await Names(o => o.AddFilter(a => a.DataInserimento, Operator.LessThan, dates[1])));
        Assert.Equal(new[] { "Gamma snc" }, await Names(o => o.AddFilter(a => a.DataInserimento, Operator.GreaterThan, dates[1])));
        Assert.Equal(names[..2], await Names(o => o.AddFilter(a => a.DataInserimento, Operator.LessThanOrEqualTo, dates[1])));
        Assert.Equal(names[1..], await Names(o => o.AddFilter(a => a.DataInserimento, Operator.GreaterThanOrEqualTo, dates[1])));
        Assert.Equal(new[] { "Beta S.r.l." }, await Names(o => o.AddFilter(a => a.RagioneSociale1, Operator.Contains, "r.l")));
        Assert.Equal(new[] { "Alfa S.p.A.", "Gamma snc" }, await Names(o => o.AddFilter(a => a.RagioneSociale1, Operator.DoesNotContain, "r.l")));
        Assert.Equal(new[] { "Gamma snc" }, await Names(o => o.AddFilter(a => a.RagioneSociale1, Operator.StartsWith, "Gam")));
        Assert.Equal(new[] { "Alfa S.p.A." }, await Names(o => o.AddFilter(a => a.RagioneSociale1, Operator.EndsWith, "p.A.")));
        // Filtering EqualTo with null matches the record whose Codice is null.
        Assert.Equal(new[] { "Gamma snc" }, await Names(o => o.AddFilter(a => a.Codice, Operator.EqualTo, null)));
        // The Or connector on the first filter joins it to the second. Codice C0 or null therefore
        // matches, giving Alfa and Gamma.
        Assert.Equal(new[] { "Alfa S.p.A.", "Gamma snc" }, await Names(o => o.AddFilter(FilterUtils<Anagrafica>.NewAggregateFilter(new[]
        {
            FilterUtils<Anagrafica>.NewFilter(a => a.Codice, Operator.EqualTo, "C0", Connector.Or),
            FilterUtils<Anagrafica>.NewFilter(a => a.Codice, Operator.EqualTo, null)
        }))));
        // The descending date sort puts Gamma first and Beta second, and Take = 2 drops Alfa.
        Assert.Equal(new[] { "Gamma snc", "Beta S.r.l." }, await Names(o => { o.AddSort(a => a.DataInserimento, Direction.Descending); o.Take = 2; }));
        // The filter follows the navigation path to the area name, so only Beta (Nord) matches.
        Assert.Equal(new[] { "Beta S.r.l." }, await Names(o => o.AddFilter(a => a.AreaGeografica.Nome, Operator.EqualTo, "Nord")));
        // Sorting by the string path ascending puts Gamma, which has no area, first, then Nord
        // (Beta), then Sud (Alfa).
        Assert.Equal(new[] { "Gamma snc", "Beta S.r.l.", "Alfa S.p.A." }, await Names(o => o.AddSort("AreaGeografica.Nome")));
        // The name holds an ampersand and a comma. The EqualTo filter must carry them through
        // unchanged to find exactly this record.
        var rossi = (await service.Add(NewAnagrafica("Rossi & Figli, snc"))).Result;
        var byName = new ListOptions<Anagrafica>();
        byName.AddFilter(a => a.RagioneSociale1, Operator.EqualTo, "Rossi & Figli, snc");
        Assert.Equal(rossi.Id, Assert.Single((await service.List(byName)).Result).Id);

        // Skip 1 and Take 1 over the three noted records, in insertion order, return Beta.
        // ReadCount is the 1 row returned, and ReadTotalCount is the 3 matches before paging.
        var options = new ListOptions<Anagrafica> { Skip = 1, Take = 1 };
        options.AddFilter(a => a.Note, Operator.EqualTo, note);
        var page = await service.List(options);
        Assert.Equal(("Beta S.r.l.", 1, 3), (page.Result.Single().RagioneSociale1, page.ReadCount, page.ReadTotalCount));
        // With SkipTotalCount set, the total is not returned.
        options.SkipTotalCount = true;
        Assert.Null((await service.List(options)).ReadTotalCount);

        // Distinct keys arrive as JsonElement values, so only string keys are kept before taking
        // the first two in descending order.
        var distinct = await service.Distinct(new DistinctOptions { Selector = new OrderBy(nameof(Anagrafica.Codice), Direction.Descending) });
        Assert.Equal(new[] { "C1", "C0" }, distinct.Result.Where(g => g.Key is JsonElement { ValueKind: JsonValueKind.String }).Select(g => g.Key.ToString()).Take(2));
        // With area names in descending order, Sud comes before Nord.
        Assert.Equal(new[] { "Sud", "Nord" }, (await service.Distinct(new DistinctOptions { Selector = new OrderBy("AreaGeografica.Nome", Direction.Descending) })).Result.Take(2).Select(g => g.Key?.ToString()));

        // The options still hold Skip 1, Take 1 and the note filter, so this fetches Beta again.
        var beta = (await service.List(options)).Result.Single();
        beta.PartitaIva = "01234567890";
        // The changed PartitaIva makes the update fail with an overridable 400 keyed by that
        // field. Resending it with ValidationOverride set succeeds.
        var refused = await service.Update(beta);
        Assert.Equal(400, refused.ProblemDetails.Status);
        Assert.True(refused.ProblemDetails.Overridable);
        Assert.Contains("PartitaIva", refused.ProblemDetails.Errors.Keys);
        Assert.True((await service.Update(beta, StandInFixture.With(s => s.ValidationOverride = true))).IsSuccess);
        // An empty record still fails with ValidationOverride set. The error on RagioneSociale1 is
        // not overridable.
        var hard = await service.Add(new Anagrafica(), StandInFixture.With(s => s.ValidationOverride = true));
        Assert.False(hard.ProblemDetails.Overridable);
        Assert.Contains("RagioneSociale1", hard.ProblemDetails.Errors.Keys);

        Assert.True((await service.Delete(beta.Id)).IsSuccess);
        Assert.Equal(404, (await service.Get(beta.Id)).ProblemDetails.Status);
        // Deleting an id that is already gone answers 404 as well.
        Assert.Equal(404, (await service.Delete(beta.Id)).ProblemDetails.Status);
    }

    [Fact]
    public async Task CompanyEntities_EveryCompanyServiceIsServed()
    {
        // Reflection collects each concrete, non-generic type whose direct base type is a closed
        // CompanyServiceBase<T>. Classes that derive from it further down are not included.
        var services = typeof(CompanyServiceBase<>).Assembly.GetTypes()
            .Where(t => !t.IsAbstract && !t.IsGenericType && t.BaseType is { IsGenericType: true } b && b.GetGenericTypeDefinition() == typeof(CompanyServiceBase<>));
        // The count guards against the scan finding too few services.
        Assert.True(services.Count() >= 31);
        foreach (var type in services)
        {
            var service = Activator.CreateInstance(type);
            var entity = type.BaseType.GenericTypeArguments[0];
            var list = type.GetMethod("List");
            Task task;
            // The positional arguments match the options, refresh and settings parameters used
            // elsewhere. A NotSupportedException thrown synchronously by List arrives wrapped in
            // TargetInvocationException, and that service is skipped.
            try { task = (Task)list.Invoke(service, new object[] { null, true, null }); }
            catch (System.Reflection.TargetInvocationException e) when (e.InnerException is NotSupportedException) { continue; }
            await task;
            // The generic response type is unknown here, so the task's Result is read by
            // reflection and cast to BaseResponse.
            var response = (BaseResponse)task.GetType().GetProperty("Result").GetValue(task);
            Assert.True(response.IsSuccess, $"{type.Name}: {response.HttpResponseMessage.StatusCode}");
        }

        var prices = new PrezzoService();
        // A default instance from NewInstance can be added unchanged and read back by its Id.
        var price = (await prices.NewInstance()).Result;
        var stored = (await prices.Add(price)).Result;
        Assert.Equal(stored.Id, (await prices.Get(stored.Id)).Result.Id);
        var prestazione = (await new PrestazioneService().Add(new Prestazione { Codice = "SRV-PREZZO", Nome = "Montaggio" })).Result;
        // The expand option asks Get to fill the Prestazione navigation property, which is then
        // checked by its Codice.
        var expand = new ExpandOptions<Prezzo>();
        expand.AddExpand(p => p.Prestazione);
        var servicePrice = (await prices.Add(new Prezzo { PrestazioneId = prestazione.Id, Importo = 30 })).Result;
        Assert.Equal("SRV-PREZZO", (await prices.Get(servicePrice.Id, expand)).Result.Prestazione?.Codice);
    }

    [Fact]
    public async Task TypedNewInstances_AreSetFromTheArgument()
    {
        // Each typed NewInstance copies its argument into the matching field. The address service
        // sets AnagraficaId to 7.
        Assert.Equal(TipoDocumento.NotaCredito, (await new DocumentoService().NewInstance(TipoDocumento.NotaCredito)).Result.TipoDocumento);
        Assert.Equal(TipoScadenza.PagamentoFornitore, (await new ScadenzaService().NewInstance(TipoScadenza.PagamentoFornitore)).Result.TipoScadenza);
        Assert.Equal(TipoListino.Acquisto, (await new ListinoService().NewInstance(TipoListino.Acquisto)).Result.TipoListino);
        Assert.Equal(7, (await new IndirizzoService().NewInstance(7)).Result.AnagraficaId);
    }

    [Fact]
    public async Task CodeTablesAndPreferences()
    {
        var tables = new TabelleService();
        // Code tables are fetched by their generic type argument.
        Assert.Contains((await tables.GetTabella<NaturaIva>()).Result, t => t.Codice == "N6.9");
        Assert.Contains((await tables.GetTabella<CassaPrevidenziale>()).Result, t => t.Codice == "TC22" && t.Descrizione == "INPS");
        Assert.Contains((await tables.GetTabella<CodicePagamento>()).Result, t => t.Codice == "MP05" && t.Descrizione == "Bonifico");

        var service = new PreferenzeService();
        Assert.NotNull((await service.NewInstance()).Result);
        var preferenze = (await service.Get(1)).Result;
        Assert.Equal("Azienda demo", preferenze.RagioneSociale1);
        preferenze.Pec = "demo@pec.localhost";
        Assert.True((await service.Update(preferenze)).IsSuccess);
        // A Get after the Update returns the new Pec, so no stale cached copy is served.
        Assert.Equal("demo@pec.localhost", (await service.Get(1)).Result.Pec);
    }

    [Fact]
    public async Task ResponseCache_SecondGetIsCached_RefreshAndWritesFetchAgain()
    {
        var service = new MarcaService();
        var marca = (await service.Add(new Marca { Nome = "Cache" })).Result;
        // The HEAD request goes to the same resource path the service reads, built from the shared
        // base address, company 1 and the new id.
        await RequestHelpers.PerformHeadRequest(new Uri(Configuration.RequestSettings.BaseAddress, $"{RequestHelpers.CustomerEntryPoint}/1/marca/{marca.Id}"), Configuration.RequestSettings.TokenAuthentication);
        var first = await service.Get(marca.Id);
        Assert.Equal("Cache", first.Result?.Nome);
        // The second Get returns the very same HttpResponseMessage, so it was served from the
        // cache.
        Assert.Same(first.HttpResponseMessage, (await service.Get(marca.Id)).HttpResponseMessage);
        // refresh: true bypasses the cache and yields a new response object.
        var refreshed = await service.Get(marca.Id, refresh: true);
        Assert.NotSame(first.HttpResponseMessage, refreshed.HttpResponseMessage);
        marca.Nome = "Cache 2";
        // After the update, the next plain Get gets a fresh response carrying the new name.
        await service.Update(marca);
        var afterWrite = await service.Get(marca.Id);
        Assert.NotSame(refreshed.HttpResponseMessage, afterWrite.HttpResponseMessage);
        Assert.Equal("Cache 2", afterWrite.Result.Nome);
    }
}
