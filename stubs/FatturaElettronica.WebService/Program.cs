// Stand-in for the e-invoice web service, which cannot be had here. It keeps in memory the JSON
// records sent to each endpoint (one path segment) and gives each a string "Id":
//   GET    /{endpoint}        all records; with If-Modified-Since only those changed after it
//   POST   /{endpoint}        a JSON array of new records; answers them with their ids
//   GET    /{endpoint}/{id}   one record, or 404
//   PUT    /{endpoint}/{id}   replaces a record (204), or 404
//   DELETE /{endpoint}/{id}   deletes a record (204), or 404
// A request whose X-Api-Key or X-Client-Id is missing, or not a non-zero Guid, gets 401.
// Start: dotnet run --project stubs/FatturaElettronica.WebService -- --urls http://127.0.0.1:5000
using System.Text.Json.Nodes;

await FatturaElettronica.WebService.StandIn.Build(args).RunAsync();

namespace FatturaElettronica.WebService
{
    public static class StandIn
    {
        private record Entry(JsonObject Record, DateTimeOffset Modified);

        public static WebApplication Build(string[] args)
        {
            var app = WebApplication.CreateBuilder(args).Build();
            var store = new Dictionary<string, Dictionary<string, Entry>>();
            var lastId = 0;

            Dictionary<string, Entry> Records(string endpoint)
            {
                if (!store.TryGetValue(endpoint, out var records))
                    store[endpoint] = records = new Dictionary<string, Entry>();
                return records;
            }

            static IResult Json(JsonNode node) => Results.Content(node.ToJsonString(), "application/json");

            static bool HasKey(HttpContext context, string name) =>
                Guid.TryParse(context.Request.Headers[name], out var key) && key != Guid.Empty;

            app.Use(async (context, next) =>
            {
                if (HasKey(context, "X-Api-Key") && HasKey(context, "X-Client-Id"))
                    await next(context);
                else
                    context.Response.StatusCode = StatusCodes.Status401Unauthorized;
            });

            app.MapGet("/{endpoint}", (string endpoint, HttpRequest request) =>
            {
                var since = request.GetTypedHeaders().IfModifiedSince;
                lock (store)
                    return Json(new JsonArray(Records(endpoint).Values
                        .Where(e => since == null || e.Modified.AddTicks(-(e.Modified.Ticks % TimeSpan.TicksPerSecond)) > since)
                        .Select(e => e.Record.DeepClone()).ToArray()));
            });

            app.MapPost("/{endpoint}", (string endpoint, JsonArray records) =>
            {
                lock (store)
                {
                    foreach (var record in records.OfType<JsonObject>())
                    {
                        var id = (++lastId).ToString();
                        record["Id"] = id;
                        Records(endpoint)[id] = new Entry((JsonObject)record.DeepClone(), DateTimeOffset.UtcNow);
                    }
                    return Json(records);
                }
            });

            app.MapGet("/{endpoint}/{id}", (string endpoint, string id) =>
            {
                lock (store)
                    return Records(endpoint).TryGetValue(id, out var entry) ? Json(entry.Record) : Results.NotFound();
            });

            app.MapPut("/{endpoint}/{id}", (string endpoint, string id, JsonObject record) =>
            {
                lock (store)
                {
                    if (!Records(endpoint).ContainsKey(id))
                        return Results.NotFound();
                    record["Id"] = id;
                    Records(endpoint)[id] = new Entry(record, DateTimeOffset.UtcNow);
                    return Results.NoContent();
                }
            });

            app.MapDelete("/{endpoint}/{id}", (string endpoint, string id) =>
            {
                lock (store)
                    return Records(endpoint).Remove(id) ? Results.NoContent() : Results.NotFound();
            });

            return app;
        }
    }
}
