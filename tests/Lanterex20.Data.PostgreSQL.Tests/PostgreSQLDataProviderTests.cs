using System;
using System.Data;
using Lanterex20.Data.Core;
using Lanterex20.Enums.Listini;
using Npgsql;
using Xunit;

namespace Lanterex20.Data.PostgreSQL.Tests
{
    /// <summary>
    /// A fresh database on the server that LANTEREX_PG names
    /// (postgres://user:password@host:port, default postgres://postgres:postgres@localhost:5432).
    /// </summary>
    public class TestDatabase
    {
        public const string Name = "lanterex_tests";
        public readonly ConnectionOptions Options;

        public TestDatabase()
        {
            var server = new Uri(Environment.GetEnvironmentVariable("LANTEREX_PG") ?? "postgres://postgres:postgres@localhost:5432");
            var user = server.UserInfo.Split(':');
            Options = new ConnectionOptions { Host = server.Host, Port = server.Port, UserName = user[0], Password = user[1] };
            using (var connection = (NpgsqlConnection)PostgreSQLDbHelpers.GetConnection("postgres", Options))
            using (var command = new NpgsqlCommand("DROP DATABASE IF EXISTS " + Name + " WITH (FORCE)", connection))
            {
                connection.Open();
                command.ExecuteNonQuery();
            }
            Assert.True(PostgreSQLDbHelpers.CreateDatabase(Name, Options));
        }
    }

    public class PostgreSQLDataProviderTests : IClassFixture<TestDatabase>
    {
        private readonly TestDatabase db;

        public PostgreSQLDataProviderTests(TestDatabase db) => this.db = db;

        private PostgreSQLDataProvider Provider(int companyId = 0) =>
            new PostgreSQLDataProvider { ConnectionOptions = db.Options, Database = TestDatabase.Name, ActiveCompanyId = companyId };

        private int NewCompany() => Provider().AddCompany("Prova srl", null, null);

        private object Sql(string text, object value = null)
        {
            using (var connection = (NpgsqlConnection)PostgreSQLDbHelpers.GetConnection(TestDatabase.Name, db.Options))
            using (var command = new NpgsqlCommand(text, connection))
            {
                connection.Open();
                command.Parameters.AddWithValue("value", value ?? DBNull.Value);
                return command.ExecuteScalar();
            }
        }

        private static DataRowView Add(DataView view, params object[] values)
        {
            var row = view.AddNew();
            for (var i = 0; i < values.Length; i += 2) row[(string)values[i]] = values[i + 1];
            row.EndEdit();
            return row;
        }

        [Fact]
        public void AddCompanyCreatesRowSchemaAndTemplateDataAndDeleteCompanyRemovesThem()
        {
            var provider = Provider();
            // Another provider reads the config before the company is added, then adds its own.
            var other = Provider();
            _ = other.ConfigDataSet;
            var id = provider.AddCompany("Uno srl", "KEY-1", "IT01234567890");
            var otherId = other.AddCompany("Due srl", null, null);
            Assert.NotEqual(id, otherId);
            Assert.Equal(5, Provider(otherId).GetData(DataKeys.ZoneGeografiche).Count);

            var reader = Provider(id);
            var row = reader.ConfigDataSet.Aziende.Rows.Find(id);
            Assert.Equal(new object[] { "Uno srl", "KEY-1", "IT01234567890" }, new[] { row["Nome"], row["LicenseKey"], row["PartitaIVA"] });
            Assert.Equal(5, reader.GetData(DataKeys.ZoneGeografiche).Count);

            provider.DeleteCompany(id);
            Assert.Null(Provider().ConfigDataSet.Aziende.Rows.Find(id));
            Assert.Equal(0L, Sql("SELECT count(*) FROM information_schema.schemata WHERE schema_name = @value", id.ToString()));
        }

        [Fact]
        public void SavedRowsReachASecondProviderAndRefetchBringsBackItsChangesAndDeletions()
        {
            var id = NewCompany();
            var a = Provider(id);
            var anagrafica = Add(a.GetData(DataKeys.Anagrafiche), "RagioneSociale1", "Rossi spa", "IsCliente", true);
            var articolo = Add(a.GetData(DataKeys.Articoli), "Codice", "A1", "Nome", "Vite");
            var listino = Add(a.GetData(DataKeys.Listini), "Nome", "Base", "TipoListino", Tipo.Vendita);
            Add(listino.CreateChildView("FK_Listini_ListiniArticoli"), "IdArticolo", articolo["Id"], "Prezzo", 9.5m);
            a.UpdateCompany(DataKeys.Anagrafiche, false);
            a.UpdateCompany(DataKeys.Articoli, false);
            a.UpdateCompany(DataKeys.Listini, true);

            var b = Provider(id);
            var anagrafiche = b.GetData(DataKeys.Anagrafiche);
            Assert.Equal("Rossi spa", anagrafiche[0]["RagioneSociale1"]);
            Assert.Equal(9.5m, b.GetData(DataKeys.Listini)[0].CreateChildView("FK_Listini_ListiniArticoli")[0]["Prezzo"]);
            // Every table opens (DataBinding2 and Esportare2 list them all), a child before its parent too.
            var c = Provider(id);
            Assert.Equal(9.5m, c.GetData(DataKeys.ListiniArticoli)[0]["Prezzo"]);
            foreach (DataKeys key in Enum.GetValues(typeof(DataKeys))) c.GetData(key);

            b.GetData(DataKeys.Articoli)[0].Row["Nome"] = "Vite M6";
            anagrafiche[0].Delete();
            b.UpdateCompany(DataKeys.Articoli, false);
            b.UpdateCompany(DataKeys.Anagrafiche, false);
            Assert.Equal(1L, Sql($"SELECT count(*) FROM {b.GetCancellazioniTableName("Cancellazioni", id)} WHERE TableName = 'Anagrafiche' AND IdRecord = @value", anagrafica["Id"]));

            a.Refetch();
            Assert.Equal("Vite M6", a.GetData(DataKeys.Articoli)[0]["Nome"]);
            Assert.Empty(a.GetData(DataKeys.Anagrafiche));
        }

        [Fact]
        public void AccessiRowsAreDeletedByTableName()
        {
            var id = NewCompany();
            var provider = Provider(id);
            var accessi = provider.GetData(DataKeys.Accessi);
            Add(accessi, "TableName", "Articoli", "TimeStamp", DateTime.UtcNow);
            Add(accessi, "TableName", "Listini", "TimeStamp", DateTime.UtcNow);
            provider.UpdateCompany(DataKeys.Accessi, false);

            accessi.Table.Rows.Find("Articoli").Delete();
            provider.UpdateCompany(DataKeys.Accessi, false);

            Assert.Equal("Listini", Sql($"SELECT string_agg(TableName, ',') FROM \"{id}\".Accessi"));
        }

        [Fact]
        public void ANewRowWhoseIdWasTakenGetsTheNextFreeIdAndKeepsItsChildren()
        {
            var id = NewCompany();
            var a = Provider(id);
            var b = Provider(id);
            var listinoA = Add(a.GetData(DataKeys.Listini), "Nome", "A");
            Add(listinoA.CreateChildView("FK_Listini_ListiniArticoli"), "IdArticolo", 1, "Prezzo", 1m);
            var listinoB = Add(b.GetData(DataKeys.Listini), "Nome", "B");
            Add(listinoB.CreateChildView("FK_Listini_ListiniArticoli"), "IdArticolo", 1, "Prezzo", 2m);
            Assert.Equal(listinoA["Id"], listinoB["Id"]);

            a.UpdateCompany(DataKeys.Listini, true);
            b.UpdateCompany(DataKeys.Listini, true);

            Assert.Equal(2, listinoB["Id"]);
            Assert.Equal(3, Add(b.GetData(DataKeys.Listini), "Nome", "C")["Id"]);
            var listini = Provider(id).GetData(DataKeys.Listini);
            listini.Sort = "Nome";
            var prezzi = listini[listini.Find("B")].CreateChildView("FK_Listini_ListiniArticoli");
            Assert.Equal(2m, prezzi[0]["Prezzo"]);
            Assert.Equal(2, listini.Count);
        }

        [Fact]
        public void RefetchReadsRowsWrittenSinceTheLastReadAndRemovesOnlyRowsRecordedInCancellazioni()
        {
            var id = NewCompany();
            var provider = Provider(id);
            var zone = provider.GetData(DataKeys.ZoneGeografiche);
            var unsaved = Add(zone, "Nome", "Estero");
            var table = provider.GetFullyQualifiedTableName("ZoneGeografiche", id);
            Sql($"UPDATE {table} SET Nome = 'Nord' WHERE Id = 1");
            Sql($"UPDATE {table} SET Nome = 'Sud Italia', TimeStamp = timezone('utc', now()) WHERE Id = 4");
            Sql($"DELETE FROM {table} WHERE Id IN (3, 5)");
            Sql($"INSERT INTO \"{id}\".Cancellazioni (TableName, IdRecord) VALUES ('ZoneGeografiche', 3), ('ZoneGeografiche', @value)", unsaved["Id"]);

            provider.Refetch();

            zone.Sort = "Id";
            Assert.Equal(new object[] { "Nord-Ovest", "Nord-Est", "Sud Italia", "Isole", "Estero" }, new[] { zone[0]["Nome"], zone[1]["Nome"], zone[2]["Nome"], zone[3]["Nome"], zone[4]["Nome"] });
            Assert.Equal(DataRowState.Added, unsaved.Row.RowState);
        }

        [Fact]
        public void LogEventoWritesAnEventiRow()
        {
            var provider = Provider(42);
            var when = new DateTime(2026, 1, 2, 3, 4, 5, DateTimeKind.Utc);
            provider.LogEvento("articolo.created", "key'1", "app", "2", when, "{\"Id\":1}");

            Assert.Equal("2.0|42|app|{\"Id\":1}", Sql("SELECT concat_ws('|', apiversion, schema, applicationid, object) FROM eventi WHERE apikey = @value", "key'1"));
            Assert.Equal(when, (DateTime)Sql("SELECT datetime FROM eventi WHERE apikey = @value", "key'1"));
        }

        [Fact]
        public void FullyQualifiedTableNamesNameTheCompanySchemaOrTheTemplate()
        {
            var id = NewCompany();
            var provider = Provider(id);
            Assert.Equal($"\"{id}\".ZoneGeografiche", provider.GetFullyQualifiedTableName("ZoneGeografiche", id));
            Assert.Equal(5L, Sql("SELECT count(*) FROM " + provider.GetFullyQualifiedTableName("ZoneGeografiche", -1)));
        }
    }
}
