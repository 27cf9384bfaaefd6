// Stand-in for the TurboDB engine, which cannot be had here and whose API no file names: the
// provider keeps its config database and its company databases as SQLite files, through
// Mono.Data.Sqlite (Debian's libmono-sqlite4.0-cil). The tables are built from ConfigDataSet and
// companyDataSet. The README names this stand-in.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.IO;
using System.Linq;
using Lanterex20.Data.Core;
using Mono.Data.Sqlite;

namespace Lanterex20.Data.TurboDB
{
    /// <summary>
    /// A provider over an embedded file database: Database is the folder that holds the config
    /// database and one database a company. A connection opens the config database and attaches
    /// the active company's database under the name CompanySchema(id).
    /// </summary>
    public class TurboDbDataProvider : DataProviderBase
    {
        private static readonly Dictionary<TypeCode, string> SqlTypes = new Dictionary<TypeCode, string>
        {
            { TypeCode.Boolean, "BOOLEAN" },
            { TypeCode.Int32, "INTEGER" },
            { TypeCode.Decimal, "DECIMAL" },
            { TypeCode.DateTime, "DATETIME" },
            { TypeCode.String, "TEXT" },
        };

        protected override string CompanyDatabaseName => CompanyFileName(ActiveCompanyId);
        protected override string ConfigDatabaseName => "Config.db";
        public override string ConfigSchema => "main";

        /// <summary>A new company's database is built from companyDataSet alone: there is no template.</summary>
        public override string TemplatesSchema => throw new NotSupportedException();

        public override string CompanySchema(int companyId) => "Azienda" + companyId;

        private string CompanyFileName(int companyId) => CompanySchema(companyId) + ".db";

        public override string GetFullyQualifiedTableName(string tableName, int companyId) => CompanySchema(companyId) + ".[" + tableName + "]";

        public override string GetCancellazioniTableName(string tableName, int companyId) => GetFullyQualifiedTableName(tableName, companyId);

        public override string GetDateAsSQLString(DateTime date) => "'" + date.ToString("yyyy-MM-dd") + "'";

        // A failed insert does not end a SQLite transaction, so the Id conflict's retry works inside it.
        protected override bool SupportsTransactions => true;

        protected override string PrimaryKeyParameterName => "@Id";

        protected override string GetColumnName(string column) => column;

        /// <summary>Times are stored in UTC.</summary>
        public override DateTime DatabaseDateTime(DateTime dateTime) => dateTime.ToUniversalTime();

        protected override bool IsConflict(Exception ex)
        {
            var error = ex as SqliteException;
            return error != null && error.ErrorCode == SQLiteErrorCode.Constraint && error.Message.Contains("UNIQUE");
        }

        protected override IDbConnection InitializeConnection(string database) => Connect(database, ActiveCompanyId);

        /// <summary>
        /// A closed connection to the folder's config database, whose missing config tables are
        /// created here. Each opening attaches the database of the company (none for id 0).
        /// </summary>
        private SqliteConnection Connect(string folder, int companyId)
        {
            Directory.CreateDirectory(folder);
            var connection = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = Path.Combine(folder, ConfigDatabaseName) }.ConnectionString);
            // Mono.Data.Sqlite refuses commands run from StateChange during a connection's first
            // opening, so that one happens here.
            connection.Open();
            CreateTables(connection, ConfigSchema, new ConfigDataSet());
            Execute(connection, "CREATE TABLE IF NOT EXISTS main.eventi (type TEXT, guid TEXT, apikey TEXT, applicationid TEXT, apiversion TEXT, schema TEXT, datetime DATETIME, object TEXT)");
            connection.Close();
            connection.StateChange += (sender, e) =>
            {
                if (e.CurrentState == ConnectionState.Open && companyId != 0) Execute(connection, "ATTACH DATABASE @p0 AS " + CompanySchema(companyId), Path.Combine(folder, CompanyFileName(companyId)));
            };
            return connection;
        }

        /// <summary>One table for each table of the data set, keyed as the data set keys it.</summary>
        private static void CreateTables(SqliteConnection connection, string schema, DataSet dataSet)
        {
            foreach (DataTable table in dataSet.Tables)
            {
                var columns = table.Columns.Cast<DataColumn>().Select(c => "[" + c.ColumnName + "] " + SqlTypes[Type.GetTypeCode(c.DataType)] + (table.PrimaryKey.Contains(c) ? " PRIMARY KEY" : ""));
                Execute(connection, "CREATE TABLE IF NOT EXISTS " + schema + ".[" + table.TableName + "] (" + string.Join(", ", columns) + ")");
            }
        }

        private static void Execute(SqliteConnection connection, string text, params object[] values)
        {
            using (var command = new SqliteCommand(text, connection))
            {
                for (var i = 0; i < values.Length; i++) command.Parameters.AddWithValue("@p" + i, values[i] ?? DBNull.Value);
                command.ExecuteNonQuery();
            }
        }

        protected override DbDataAdapter InitializeCompanyDataAdapter(DataTable table, IDbConnection connection, bool addSinceWhenParameter)
        {
            var adapter = CreateAdapter(table, (SqliteConnection)connection, CompanySchema(ActiveCompanyId));
            if (addSinceWhenParameter)
            {
                adapter.SelectCommand.CommandText += " WHERE [TimeStamp] > @Since";
                adapter.SelectCommand.Parameters.Add("@Since", DbType.DateTime);
            }
            adapter.RowUpdated += OnRowUpdated;
            return adapter;
        }

        protected override DbDataAdapter InitializeConfigDataAdapter(DataTable table, IDbConnection connection) => CreateAdapter(table, (SqliteConnection)connection, ConfigSchema);

        /// <summary>Reads and writes every column of the table; a table without key is only read and added to.</summary>
        private static SqliteDataAdapter CreateAdapter(DataTable table, SqliteConnection connection, string schema)
        {
            var name = schema + ".[" + table.TableName + "]";
            var columns = table.Columns.Cast<DataColumn>().ToList();
            var adapter = new SqliteDataAdapter("SELECT " + string.Join(", ", columns.Select(c => "[" + c.ColumnName + "]")) + " FROM " + name, connection);
            adapter.InsertCommand = Command(connection, "INSERT INTO " + name + " (" + string.Join(", ", columns.Select(c => "[" + c.ColumnName + "]")) + ") VALUES (" + string.Join(", ", columns.Select(c => "@" + c.ColumnName)) + ")", columns);
            var key = table.PrimaryKey.FirstOrDefault();
            if (key != null)
            {
                var where = " WHERE [" + key.ColumnName + "] = @" + key.ColumnName;
                var values = columns.Where(c => c != key).ToList();
                adapter.UpdateCommand = Command(connection, "UPDATE " + name + " SET " + string.Join(", ", values.Select(c => "[" + c.ColumnName + "] = @" + c.ColumnName)) + where, values.Concat(new[] { key }));
                adapter.DeleteCommand = Command(connection, "DELETE FROM " + name + where, new[] { key });
            }
            return adapter;
        }

        private static SqliteCommand Command(SqliteConnection connection, string text, IEnumerable<DataColumn> columns)
        {
            var command = new SqliteCommand(text, connection);
            foreach (var column in columns)
            {
                command.Parameters.Add(new SqliteParameter("@" + column.ColumnName, DbHelpers.DbTypes[Type.GetTypeCode(column.DataType)]) { SourceColumn = column.ColumnName });
            }
            return command;
        }

        protected override DbDataAdapter InitializeDeleteDataAdapter(IDbConnection connection, int companyId)
        {
            var sqlite = (SqliteConnection)connection;
            var name = GetCancellazioniTableName("Cancellazioni", companyId);
            var adapter = new SqliteDataAdapter("SELECT [IdRecord] FROM " + name + " WHERE [TableName] = @TableName AND [TimeStamp] > @Since", sqlite);
            adapter.SelectCommand.Parameters.Add("@TableName", DbType.String);
            adapter.SelectCommand.Parameters.Add("@Since", DbType.DateTime);
            adapter.InsertCommand = new SqliteCommand("INSERT INTO " + name + " ([TableName], [IdRecord], [TimeStamp]) VALUES (@TableName, @IdRecord, @TimeStamp)", sqlite);
            adapter.InsertCommand.Parameters.Add(new SqliteParameter("@TableName", DbType.String) { SourceColumn = "TableName" });
            adapter.InsertCommand.Parameters.Add(new SqliteParameter("@IdRecord", DbType.Int32) { SourceColumn = "IdRecord" });
            // The deletions are recorded once the tables are written, so they are stamped now.
            adapter.InsertCommand.Parameters.Add(new SqliteParameter("@TimeStamp", DbType.DateTime) { Value = DatabaseDateTime(DateTime.Now) });
            return adapter;
        }

        protected override DbCommand InitializeCommand(IDbConnection connection, string commandText) => new SqliteCommand(commandText, (SqliteConnection)connection);

        public override void LogEvento(string type, string apiKey, string applicationId, string apiVersion, DateTime dateTime, string @object)
        {
            using (var connection = Connect(Database, 0))
            {
                connection.Open();
                Execute(connection, "INSERT INTO main.eventi VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7)",
                    type, Guid.NewGuid().ToString(), apiKey, applicationId, apiVersion + ".0", ActiveCompanyId.ToString(), dateTime, @object);
            }
        }

        /// <summary>
        /// Saves the company's Aziende row first, so its Id names the new company database, which
        /// then gets the tables of companyDataSet.
        /// </summary>
        public override int AddCompany(string companyName, string licenseKey, string vatId)
        {
            var row = ConfigDataSet.Aziende.NewAziendeRow();
            row.Nome = companyName;
            row.LicenseKey = licenseKey;
            row["PartitaIVA"] = vatId;
            ConfigDataSet.Aziende.AddAziendeRow(row);
            UpdateConfig(DataKeys.Aziende);
            using (var connection = Connect(Database, row.Id))
            {
                connection.Open();
                CreateTables(connection, CompanySchema(row.Id), new companyDataSet());
            }
            return row.Id;
        }

        /// <summary>Removes the company's config rows, then its database file.</summary>
        public override void DeleteCompany(int companyId)
        {
            ConfigDataSet.Aziende.Rows.Find(companyId).Delete();
            UpdateConfig(DataKeys.Aziende, DataKeys.Licenze);
            File.Delete(Path.Combine(Database, CompanyFileName(companyId)));
        }
    }
}
