// Stand-in for the real Lanterex20 web API, not the real service: the generic routes of one store
// (get, list, distinct, new, add, update, delete), used for every endpoint of Configuration.Endpoints.
using System.Text.Json;

namespace Lanterex.WebApi;

public static class Crud
{
    /// <summary>
    /// Maps the routes of one entity type under the group; company is read from the route (0 for
    /// stores that are not company scoped).
    /// </summary>
    public static void Map(RouteGroupBuilder group, string endpoint, Type type, Db db, bool readOnly = false)
    {
        group.MapGet(endpoint, (HttpContext c) => List(c, db, type));
        group.MapGet($"{endpoint}/{{id:int}}", (HttpContext c, int id) => Get(c, db, type, id));
        if (readOnly) return;
        group.MapGet($"{endpoint}/distinct", (HttpContext c) => Distinct(c, db, type));
        group.MapGet($"{endpoint}/new", (HttpContext c) => New(c, type));
        group.MapPost(endpoint, (Func<HttpContext, Task<IResult>>)(c => Add(c, db, type)));
        group.MapPut($"{endpoint}/{{id:int}}", (HttpContext c, int id) => Update(c, db, type, id));
        group.MapDelete($"{endpoint}/{{id:int}}", (HttpContext c, int id) => Delete(c, db, type, id));
    }

    /// <summary>
    /// The company of the route, which must exist; 0 when the route has none.
    /// </summary>
    public static int Company(HttpContext c, Db db)
    {
        if (c.Request.RouteValues["cid"] is not string text) return 0;
        var company = int.Parse(text);
        return db.Find<Azienda>(0, company) != null ? company : throw new ApiError(404, $"Company {company} not found");
    }

    public static IEntity Existing(Db db, int company, Type type, int id) =>
        db.Find(company, type, id) ?? throw new ApiError(404, $"{type.Name} {id} not found");

    private static IResult Get(HttpContext c, Db db, Type type, int id)
    {
        var company = Company(c, db);
        var entity = Db.Clone(Existing(db, company, type, id));
        Query.Expand(db, company, entity, c.Request.Query["expand"]);
        return StandIn.Ok(Db.Out(entity));
    }

    private static IResult List(HttpContext c, Db db, Type type)
    {
        var company = Company(c, db);
        var query = c.Request.Query;
        IEnumerable<object> items = Query.Related(db, company, type, db.Set(company, type).Values, $"{query["filter"]},{query["order"]}");
        if (!string.IsNullOrEmpty(query["filter"])) items = items.Where(Query.Filter(type, query["filter"]));
        var all = Query.Order(items, type, query["order"]).ToList();
        var page = Page(all, query).Select(e =>
        {
            var copy = Db.Clone(db.Find(company, type, ((IEntity)e).Id));
            Query.Expand(db, company, copy, query["expand"]);
            return Db.Out(copy);
        }).ToList();
        c.Response.Headers["X-Read-Count"] = page.Count.ToString();
        if (!query.ContainsKey("skipTotalCount")) c.Response.Headers["X-Read-TotalCount"] = all.Count.ToString();
        return StandIn.Ok(page);
    }

    private static IEnumerable<T> Page<T>(IEnumerable<T> items, IQueryCollection query)
    {
        var skip = int.TryParse(query["skip"], out var s) ? s : 0;
        var take = int.TryParse(query["take"], out var t) && t > 0 ? t : int.MaxValue;
        return items.Skip(skip).Take(take);
    }

    /// <summary>
    /// The distinct values of the selector property ("Nome" or "-Nome"), in its order.
    /// </summary>
    private static IResult Distinct(HttpContext c, Db db, Type type)
    {
        var company = Company(c, db);
        var selector = c.Request.Query["selector"].ToString();
        var path = Query.Path(type, selector.TrimStart('-'));
        var values = Query.Related(db, company, type, db.Set(company, type).Values, selector).Select(e => Query.Read(e, path)).Distinct().Select(v => new DistinctPropertyGroup { Key = v });
        var sorted = Query.Order(values, typeof(DistinctPropertyGroup), selector.StartsWith('-') ? "-Key" : "Key");
        return StandIn.Ok(Page(sorted, c.Request.Query).ToList());
    }

    /// <summary>
    /// A new instance with its defaults: a user account in the caller's database, today's date where
    /// the model has a Data date, and every
    /// query value that names a property (e.g. TipoDocumento, AnagraficaId).
    /// </summary>
    private static IResult New(HttpContext c, Type type)
    {
        var entity = Activator.CreateInstance(type);
        if (entity is Account account) (account.Role, account.DataBaseId) = (AccountRoles.User, ((Account)c.Items["account"]).DataBaseId);
        if (type.GetProperty("Data")?.PropertyType == typeof(DateTime)) type.GetProperty("Data").SetValue(entity, DateTime.Today);
        foreach (var (key, value) in c.Request.Query)
        {
            var property = Query.Path(type, key)[0];
            property.SetValue(entity, Query.Parse(value, property.PropertyType));
        }
        return StandIn.Ok(entity);
    }

    public static async Task<IEntity> Body(HttpContext c, Type type) =>
        (IEntity)await JsonSerializer.DeserializeAsync(c.Request.Body, type, StandIn.Json) ?? throw new ApiError(400, "A body is required");

    private static async Task<IResult> Add(HttpContext c, Db db, Type type)
    {
        var company = Company(c, db);
        var entity = await Body(c, type);
        Db.Validate(entity, c.Request.Query["validationoverride"] == "true");
        if (entity is Account account && db.All<Account>(0).Any(a => a.UserName == account.UserName))
            throw new ApiError(409, $"User name '{account.UserName}' is taken");
        entity.Id = 0;
        db.Save(company, entity);
        db.Record(c, company, entity, Eventi.EventTypes.Create);
        return StandIn.Ok(Db.Out(entity), 201);
    }

    private static async Task<IResult> Update(HttpContext c, Db db, Type type, int id)
    {
        var company = Company(c, db);
        var old = Existing(db, company, type, id);
        var entity = await Body(c, type);
        if (entity is Account account)
        {
            account.Password ??= ((Account)old).Password;
            if (db.All<Account>(0).Any(a => a.UserName == account.UserName && a.Id != id))
                throw new ApiError(409, $"User name '{account.UserName}' is taken");
        }
        Db.Validate(entity, c.Request.Query["validationoverride"] == "true");
        entity.Id = id;
        db.Save(company, entity);
        db.Record(c, company, entity, Eventi.EventTypes.Update);
        return StandIn.Ok(Db.Out(entity));
    }

    private static IResult Delete(HttpContext c, Db db, Type type, int id)
    {
        var company = Company(c, db);
        var entity = Existing(db, company, type, id);
        db.Set(company, type).Remove(id);
        db.Record(c, company, entity, Eventi.EventTypes.Delete);
        return StandIn.Ok(Db.Out(entity));
    }
}
