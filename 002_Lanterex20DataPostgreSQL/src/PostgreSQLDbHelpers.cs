using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using Npgsql;
using Lanterex20.Data.Core;

namespace Lanterex20.Data.PostgreSQL
{
    /// <summary>
    /// Connections and schemas of a PostgreSQL database that holds the config schema "config",
    /// the template schema "company", one schema a company (named by its id) and the table eventi.
    /// </summary>
    public static class PostgreSQLDbHelpers
    {
        private static readonly Dictionary<TypeCode, string> SqlTypes = new Dictionary<TypeCode, string>
        {
            { TypeCode.Boolean, "boolean" },
            { TypeCode.Int32, "integer" },
            { TypeCode.Decimal, "numeric" },
            { TypeCode.DateTime, "timestamp" },
            { TypeCode.String, "text" },
        };

        /// <summary>The rows every new company starts with, copied from the "company" schema.</summary>
        private static readonly string[] ZoneGeografiche = { "Nord-Ovest", "Nord-Est", "Centro", "Sud", "Isole" };

        /// <summary>A new, closed connection to the database.</summary>
        public static IDbConnection GetConnection(string database, ConnectionOptions options)
        {
            var builder = new NpgsqlConnectionStringBuilder { Host = options.Host, Username = options.UserName, Password = options.Password, Database = database };
            if (options.Port != 0) builder.Port = options.Port;
            return new NpgsqlConnection(builder.ConnectionString);
        }

        /// <summary>
        /// Creates the schema with one table for each table of the data set (TimeStamp columns
        /// default to the current UTC time) and returns the open connection. dropExisting drops a
        /// schema of that name first; templateSchema names the template the data set stands for,
        /// which here is built from the data set alone.
        /// </summary>
        public static IDbConnection CreateDatabaseSchema(string database, string schemaName, DataSet dataSet, ConnectionOptions options, bool dropExisting, string templateSchema)
        {
            var sql = new StringBuilder();
            if (dropExisting) sql.AppendFormat("DROP SCHEMA IF EXISTS \"{0}\" CASCADE; ", schemaName);
            sql.AppendFormat("CREATE SCHEMA \"{0}\"; ", schemaName);
            foreach (DataTable table in dataSet.Tables)
            {
                var columns = table.Columns.Cast<DataColumn>().Select(c => c.ColumnName + " " + SqlTypes[Type.GetTypeCode(c.DataType)] + (c.ColumnName == "TimeStamp" ? " DEFAULT timezone('utc', now())" : ""));
                if (table.PrimaryKey.Length > 0) columns = columns.Concat(new[] { "PRIMARY KEY (" + string.Join(", ", table.PrimaryKey.Select(c => c.ColumnName)) + ")" });
                sql.AppendFormat("CREATE TABLE \"{0}\".{1} ({2}); ", schemaName, table.TableName, string.Join(", ", columns));
            }
            var connection = (NpgsqlConnection)GetConnection(database, options);
            connection.Open();
            using (var command = new NpgsqlCommand(sql.ToString(), connection)) command.ExecuteNonQuery();
            return connection;
        }

        /// <summary>Copies the rows of every table of one schema into the table of the same name of another.</summary>
        public static void CopyData(string fromSchema, string toSchema, NpgsqlConnection connection)
        {
            var tables = new List<Tuple<string, string>>();
            using (var command = new NpgsqlCommand("SELECT table_name, string_agg(column_name, ', ' ORDER BY ordinal_position) FROM information_schema.columns WHERE table_schema = @schema GROUP BY table_name", connection))
            {
                command.Parameters.AddWithValue("schema", fromSchema);
                using (var reader = command.ExecuteReader())
                {
                    while (reader.Read()) tables.Add(Tuple.Create(reader.GetString(0), reader.GetString(1)));
                }
            }
            foreach (var table in tables)
            {
                using (var command = new NpgsqlCommand(string.Format("INSERT INTO \"{0}\".{2} ({3}) SELECT {3} FROM \"{1}\".{2}", toSchema, fromSchema, table.Item1, table.Item2), connection))
                {
                    command.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Sets up a new database: the config schema, the "company" template schema with its rows
        /// and the table eventi. Returns false, changing nothing, when the database exists.
        /// </summary>
        public static bool CreateDatabase(string database, ConnectionOptions options)
        {
            using (var connection = (NpgsqlConnection)GetConnection("postgres", options))
            {
                connection.Open();
                using (var command = new NpgsqlCommand("SELECT 1 FROM pg_database WHERE datname = @name", connection))
                {
                    command.Parameters.AddWithValue("name", database);
                    if (command.ExecuteScalar() != null) return false;
                }
                using (var command = new NpgsqlCommand("CREATE DATABASE \"" + database + "\"", connection)) command.ExecuteNonQuery();
            }
            CreateDatabaseSchema(database, "config", new ConfigDataSet(), options, false, null).Dispose();
            using (var connection = (NpgsqlConnection)CreateDatabaseSchema(database, "company", new companyDataSet(), options, false, null))
            {
                using (var command = new NpgsqlCommand("CREATE TABLE public.eventi (type text, guid uuid, apikey text, applicationid text, apiversion text, schema text, datetime timestamp, object text)", connection))
                {
                    command.ExecuteNonQuery();
                }
                for (var i = 0; i < ZoneGeografiche.Length; i++)
                {
                    using (var command = new NpgsqlCommand("INSERT INTO \"company\".ZoneGeografiche (Id, Nome) VALUES (@id, @nome)", connection))
                    {
                        command.Parameters.AddWithValue("id", i + 1);
                        command.Parameters.AddWithValue("nome", ZoneGeografiche[i]);
                        command.ExecuteNonQuery();
                    }
                }
            }
            return true;
        }
    }
}
