// Example of the PostgreSQL provider: sets up the database, adds a company, saves an Articolo
// and reads it back through a second provider. LANTEREX_PG gives the server as
// postgres://user:password@host:port (default postgres://postgres:postgres@localhost:5432).
using System;
using System.Data;
using Lanterex20.Data.Core;
using Lanterex20.Data.PostgreSQL;

var server = new Uri(Environment.GetEnvironmentVariable("LANTEREX_PG") ?? "postgres://postgres:postgres@localhost:5432");
var user = server.UserInfo.Split(':');
var options = new ConnectionOptions { Host = server.Host, Port = server.Port, UserName = user[0], Password = user[1] };
var database = args.Length > 0 ? args[0] : "lanterex";

Console.WriteLine(PostgreSQLDbHelpers.CreateDatabase(database, options) ? $"Database {database} set up." : $"Database {database} already set up.");

var provider = new PostgreSQLDataProvider { ConnectionOptions = options, Database = database };
var companyId = provider.AddCompany("Esempio srl", null, "01234567890");
Console.WriteLine($"Company {companyId} added, schema \"{companyId}\" created.");

provider.ActiveCompanyId = companyId;
var articoli = provider.GetData(DataKeys.Articoli);
var articolo = articoli.AddNew();
articolo["Codice"] = "A001";
articolo["Nome"] = "Vite a testa esagonale";
articolo["DataInserimento"] = DateTime.Today;
articolo.EndEdit();
Console.WriteLine($"Articolo added with Id {articolo["Id"]}.");
provider.UpdateCompany(DataKeys.Articoli, false);

var reader = new PostgreSQLDataProvider { ConnectionOptions = options, Database = database, ActiveCompanyId = companyId };
foreach (DataRowView row in reader.GetData(DataKeys.Articoli))
    Console.WriteLine($"Read back: {row["Id"]} {row["Codice"]} {row["Nome"]} {row["DataInserimento"]:d}");
foreach (DataRowView row in reader.GetData(DataKeys.ZoneGeografiche))
    Console.WriteLine($"Zona geografica from the template: {row["Nome"]}");
