/*
 * Implements the PostgreSQL side of the data provider, with each company's tables held in a schema
 * named by its quoted numeric id and the shared tables in the "config" schema. The adapter
 * builders read a DataTable's columns to generate SELECT, INSERT, UPDATE and DELETE text whose
 * parameters are bound to source columns, so the base class can Fill and Update through them.
 * Every method that opens its own connection first requires ConnectionOptions to be set, and
 * company commands target the schema of ActiveCompanyId. Creating a company saves its Aziende row
 * first, because the saved id names the new schema, which is then created and filled from a
 * template schema.
 */
using System.Data.Common;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data;
using Npgsql;
using NpgsqlTypes;
using Lanterex20.Data.Core;

namespace Lanterex20.Data.PostgreSQL
{
	public class PostgreSQLDataProvider : Lanterex20.Data.Core.DataProviderBase
	{
        /// <summary>
        /// Reading this property always throws NotSupportedException, so any base-class path that
        /// asks for a company database name fails on this provider.
        /// </summary>
        protected override string CompanyDatabaseName => throw new NotSupportedException();
        protected override string ConfigDatabaseName => "config";
        /// <summary>
        /// ConfigSchema, TemplatesSchema and CompanySchema all return the connection's Database
        /// name, whatever company id is passed.
        /// </summary>
        public override string ConfigSchema => Database;
        public override string TemplatesSchema => Database;
        public override string CompanySchema(int companyId)
        {
            return Database;
        }

        /// <summary>
        /// The schema is double-quoted because PostgreSQL rejects an unquoted identifier that
        /// starts with a digit; for example, id 7 and table Clienti give "7".Clienti, and id -1
        /// gives "company".Clienti. The table name stays unquoted, so PostgreSQL folds it to lower
        /// case.
        /// </summary>
        public override string GetFullyQualifiedTableName(string tableName, int companyId)
        {
            return $"\"{(companyId == -1 ? "company" : companyId.ToString())}\".{tableName}";
        }

        public override string GetCancellazioniTableName(string tableName, int companyId)
        {
            // The company id is quoted as in GetFullyQualifiedTableName, so the result reads
            // "7".Cancellazioni.
            return string.Format("\"{0}\".{1}", companyId, tableName);
        }

        protected override bool SupportsTransactions
        {
            get
            {
                return false;
            }
        }

        /// <summary>
        /// This matches the parameter name that GetUpdateCommand and GetDeleteCommand bind for
        /// every table except Accessi.
        /// </summary>
        protected override string PrimaryKeyParameterName =>
            "Id";

        /// <summary>
        /// Inserts one eventi row with a new Guid per call, ActiveCompanyId in the schema column
        /// and ".0" appended to apiVersion, so "2" is stored as 2.0. The text values are embedded
        /// as quote-doubled literals, and only the timestamp is bound as a parameter.
        /// </summary>
        public override void LogEvento(string type, string apiKey, string applicationId, string apiVersion, DateTime dateTime, string @object)
        {
            if (ConnectionOptions == null) throw new ArgumentNullException("ConnectionOptions");
            using (var cn = (NpgsqlConnection)PostgreSQLDbHelpers.GetConnection(this.Database, ConnectionOptions))
            {
                var mustClose = cn.State == ConnectionState.Closed;
                cn.Open();
                using (var eventCommand = new NpgsqlCommand(string.Format("INSERT INTO eventi (type, guid, apikey, applicationid, apiversion, schema, datetime, object) VALUES ('{0}', '{1}', '{2}', '{3}', '{4}.0', '{5}', :dateTime, '{6}')", EscapeLiteral(type), Guid.NewGuid(), EscapeLiteral(apiKey), EscapeLiteral(applicationId), EscapeLiteral(apiVersion), ActiveCompanyId, EscapeLiteral(@object)), cn))
                {
                    var param = new NpgsqlParameter(":datetime", DbType.DateTime) { Value = dateTime };
                    eventCommand.Parameters.Add(param);
                    eventCommand.ExecuteNonQuery();
                    if (mustClose) cn.Close();
                }
            }
        }

        /// <summary>
        /// Doubles each single quote so the value can sit inside a SQL literal, turning l'anno into
        /// l''anno. A null input returns null, which string.Format renders as empty text, giving
        /// ''.
        /// </summary>
        private static string EscapeLiteral(string value)
        {
            return value?.Replace("'", "''");
        }

        protected override IDbConnection InitializeConnection(string database)
        {
            if (ConnectionOptions == null) throw new ArgumentNullException("ConnectionOptions");
            return PostgreSQLDbHelpers.GetConnection(database, ConnectionOptions);
        }

        /// <summary>
        /// All four commands target the schema of ActiveCompanyId over the same connection.
        /// AddWithKey makes Fill add primary key information, and with ContinueUpdateOnError false,
        /// Update stops at the first row that fails. Only company adapters get the RowUpdated
        /// handler.
        /// </summary>
        protected override DbDataAdapter InitializeCompanyDataAdapter(DataTable table, IDbConnection connection, bool addSinceWhenParameter)
        {
            var adapter = new NpgsqlDataAdapter
            {
                SelectCommand = GetSelectCommand(table, ActiveCompanyId.ToString(), connection, addSinceWhenParameter),
                InsertCommand = GetInsertCommand(table, ActiveCompanyId.ToString(), connection),
                UpdateCommand = GetUpdateCommand(table, ActiveCompanyId.ToString(), connection),
                DeleteCommand = GetDeleteCommand(table, ActiveCompanyId.ToString(), connection),
                MissingSchemaAction = MissingSchemaAction.AddWithKey,
                ContinueUpdateOnError = false,
            };
            adapter.RowUpdated += OnRowUpdated;
            return adapter;
        }

        /// <summary>
        /// Selects writable columns plus PartitaIVA even when it is read-only, and always leaves
        /// out ProgressivoGiornale. For example, columns Id, Nome, ProgressivoGiornale and a
        /// read-only Totale give SELECT Id, Nome FROM "7".T.
        /// </summary>
        private NpgsqlCommand GetSelectCommand(DataTable table, string schema, IDbConnection connection, bool addSinceWhenParameter)
        {
            var command = new NpgsqlCommand { Connection = (NpgsqlConnection)connection, CommandTimeout = 600 };
            var columns = new StringBuilder();
            foreach (DataColumn column in table.Columns) if ((!column.ReadOnly || column.ColumnName == "PartitaIVA") && column.ColumnName != "ProgressivoGiornale") columns.Append(column.ColumnName + ", ");
            // This drops the trailing ", " and needs at least one selected column; with none,
            // Remove is called with start -2 and throws ArgumentOutOfRangeException.
            columns.Remove(columns.Length - 2, 2);
            var cmdText = new StringBuilder(string.Format("SELECT {0} FROM \"{1}\".{2}", columns, schema, table.TableName));
            if (addSinceWhenParameter)
            {
                cmdText.Append(" WHERE TimeStamp > @Since");
                // The Since parameter is created without a value, so the caller must set it before
                // Fill. CommandTimeout is in seconds, so each command built here allows 600 s.
                command.Parameters.Add("Since", NpgsqlDbType.Timestamp);
            }
            command.CommandText = cmdText.ToString();
            return command;
        }

        private NpgsqlCommand GetInsertCommand(DataTable table, string schema, IDbConnection connection)
        {
            var command = new NpgsqlCommand { Connection = (NpgsqlConnection)connection, CommandTimeout = 600 };
            var cmdText = new StringBuilder();
            cmdText.Append("INSERT INTO \"" + schema + "\"." + table.TableName + " ");
            var cols = new StringBuilder("(");
            var vals = new StringBuilder("(");
            foreach (DataColumn column in table.Columns)
            {
                if ((!column.ReadOnly || column.ColumnName == "PartitaIVA") && column.ColumnName != "ProgressivoGiornale")
                {
                    cols.Append(column.ColumnName + ", ");
                    vals.Append("@" + column.ColumnName + ", ");
                    // The DbType comes from DbHelpers.DbTypes, looked up by the TypeCode of the
                    // column's .NET type.
                    command.Parameters.Add(new NpgsqlParameter { SourceColumn = column.ColumnName, ParameterName = column.ColumnName, DbType = DbHelpers.DbTypes[Type.GetTypeCode(column.DataType)] });
                }
            }
            cols.Remove(cols.Length - 2, 2);
            cols.Append(")");
            vals.Remove(vals.Length - 2, 2);
            vals.Append(")");
            cmdText.Append(cols);
            cmdText.Append(" VALUES ");
            cmdText.Append(vals);
            command.CommandText = cmdText.ToString();
            return command;
        }

        private NpgsqlCommand GetUpdateCommand(DataTable table, string schema, IDbConnection connection)
        {
            var command = new NpgsqlCommand { Connection = (NpgsqlConnection)connection, CommandTimeout = 600 };
            var cmdText = new StringBuilder();
            cmdText.Append("UPDATE \"" + schema + "\"." + table.TableName + " SET ");
            var sets = new StringBuilder();
            foreach (DataColumn column in table.Columns)
            {
                // Unlike the INSERT, read-only columns are left out of the SET list, PartitaIVA
                // included. Id and TableName are also left out, so key values are never rewritten
                // and no table can change a TableName column through this command.
                if (!column.ReadOnly && column.ColumnName != "Id" && column.ColumnName != "TableName" && column.ColumnName != "ProgressivoGiornale")
                {
                    sets.Append(column.ColumnName + " = @" + column.ColumnName + ", ");
                    command.Parameters.Add(new NpgsqlParameter { SourceColumn = column.ColumnName, ParameterName = column.ColumnName, DbType = DbHelpers.DbTypes[Type.GetTypeCode(column.DataType)] });
                }
            }
            sets.Remove(sets.Length - 2, 2);
            cmdText.Append(sets);
            cmdText.Append(" WHERE ");
            // Accessi rows are matched by their TableName string, and every other table is matched
            // by an Int32 Id.
            if (table.TableName == "Accessi")
            {
                cmdText.Append("TableName = @TableName");
                command.Parameters.Add(new NpgsqlParameter { SourceColumn = "TableName", ParameterName = "TableName", DbType = DbType.String });
            }
            else
            {
                cmdText.Append("Id = @Id");
                command.Parameters.Add(new NpgsqlParameter { SourceColumn = "Id", ParameterName = "Id", DbType = DbType.Int32 });
            }
            command.CommandText = cmdText.ToString();
            return command;
        }

        private NpgsqlCommand GetDeleteCommand(DataTable table, string schema, IDbConnection connection)
        {
            var command = new NpgsqlCommand { Connection = (NpgsqlConnection)connection, CommandTimeout = 600 };
            // Every table except Accessi deletes by Id; Accessi rows are keyed by TableName, as in
            // UPDATE.
            var key = table.TableName == "Accessi" ? "TableName" : "Id";
            command.CommandText = "DELETE FROM \"" + schema + "\"." + table.TableName + " WHERE " + key + " = @" + key;
            command.Parameters.Add(new NpgsqlParameter { SourceColumn = key, ParameterName = key, DbType = key == "Id" ? DbType.Int32 : DbType.String });
            return command;
        }

        /// <summary>
        /// Built by the same helpers as the company adapters, but against the fixed "config"
        /// schema, with no Since filter and no RowUpdated handler.
        /// </summary>
        protected override DbDataAdapter InitializeConfigDataAdapter(DataTable table, IDbConnection connection)
        {
            return new NpgsqlDataAdapter
            {
                SelectCommand = GetSelectCommand(table, "config", connection, false),
                InsertCommand = GetInsertCommand(table, "config", connection),
                UpdateCommand = GetUpdateCommand(table, "config", connection),
                DeleteCommand = GetDeleteCommand(table, "config", connection),
                MissingSchemaAction = MissingSchemaAction.AddWithKey,
                ContinueUpdateOnError = false,
            };
        }

        /// <summary>
        /// Reads the idrecord values that the company's cancellazioni table logged for one table
        /// after a given TimeStamp, and appends new TableName/IdRecord pairs to it. With no update
        /// or delete command, the adapter can only read and add rows.
        /// </summary>
        protected override DbDataAdapter InitializeDeleteDataAdapter(IDbConnection connection, int companyId)
        {
            // Select
            var selectCommand = new NpgsqlCommand
            {
                Connection = (NpgsqlConnection)connection,
                CommandTimeout = 600,
				CommandText = string.Format("SELECT idrecord FROM \"{0}\".cancellazioni WHERE TableName = @TableName AND TimeStamp > @TimeStamp", companyId),
            };
            selectCommand.Parameters.Add(new NpgsqlParameter { SourceColumn = "TableName", ParameterName = "TableName", DbType = DbType.String });
            selectCommand.Parameters.Add(new NpgsqlParameter { SourceColumn = "TimeStamp", ParameterName = "TimeStamp", DbType = DbType.DateTime });
            // Insert
            var insertCommand = new NpgsqlCommand
            {
                Connection = (NpgsqlConnection)connection,
                CommandTimeout = 600,
                CommandText = "INSERT INTO " + GetFullyQualifiedTableName("Cancellazioni", companyId) + " (TableName, IdRecord) VALUES (@TableName, @IdRecord)",
            };
            insertCommand.Parameters.Add(new NpgsqlParameter { SourceColumn = "TableName", ParameterName = "TableName", DbType = DbType.String });
            insertCommand.Parameters.Add(new NpgsqlParameter { SourceColumn = "IdRecord", ParameterName = "IdRecord", DbType = DbType.Int32 });
            // Data Adapter
            return new NpgsqlDataAdapter
            {
                SelectCommand = selectCommand,
                InsertCommand = insertCommand,
            };
        }

        /// <summary>
        /// Removing every '[' and ']' turns bracket-quoted names such as [Clienti] into plain
        /// Clienti, which PostgreSQL folds to lower case; brackets inside string literals are
        /// removed as well.
        /// </summary>
        protected override DbCommand InitializeCommand(IDbConnection connection, string commandText)
        {
            return new NpgsqlCommand
            {
                Connection = (NpgsqlConnection)connection,
                CommandTimeout = 600,
                CommandText = commandText.Replace("[", "").Replace("]", ""),
            };
        }

        /// <summary>
        /// Only the date part is kept, as a quoted yyyy-MM-dd literal; the time of day is dropped.
        /// </summary>
        public override string GetDateAsSQLString(DateTime date)
        {
            return "'" + date.ToString("yyyy-MM-dd") + "'";
        }

        /// <summary>
        /// True only for a PostgresException with SqlState 23505 (unique violation); any other
        /// exception returns false, which keeps the retry filter in CreateNewCompany narrow.
        /// </summary>
        protected override bool IsConflict(Exception ex)
        {
            var error = ex as PostgresException;
            return error != null && error.SqlState == PostgresErrorCodes.UniqueViolation;
        }

        /// <summary>
        /// New companies are copied from the "company" template schema, and the name and VAT id are
        /// then stored through the base class.
        /// </summary>
        public override int AddCompany(string companyName, string licenseKey, string vatId)
        {
            var companyId = CreateNewCompany(companyName, licenseKey, "company");
            SetCompanyVatIdAndName(companyId, vatId, companyName);
            return companyId;
        }

        /// <summary>
        /// Lower-casing matches PostgreSQL's folding of unquoted identifiers, so IdRecord is looked
        /// up as idrecord.
        /// </summary>
        protected override string GetColumnName(string column)
        {
            return column.ToLower();
        }

        /// <summary>
        /// The Aziende row is removed and saved, together with Licenze, before the schema is
        /// dropped. If the id is not in the table, Find returns null and Delete throws before
        /// anything changes. DROP SCHEMA ... CASCADE removes every table in the company schema.
        /// </summary>
        public override void DeleteCompany(int companyId)
        {
            if (ConnectionOptions == null)
                throw new ArgumentNullException("ConnectionOptions");
            ConfigDataSet.Aziende.Rows.Find(companyId).Delete();
            UpdateConfig(DataKeys.Aziende, DataKeys.Licenze);
            using (var cn = (NpgsqlConnection)PostgreSQLDbHelpers.GetConnection(Database, ConnectionOptions))
            {
                cn.Open();
                using (var cmd = new NpgsqlCommand(string.Format("DROP SCHEMA IF EXISTS \"{0}\" CASCADE", companyId), cn))
                {
                    cmd.ExecuteNonQuery();
                }
            }
        }

        private int CreateNewCompany(string companyName, string licenseKey, string template)
        {
            if (ConnectionOptions == null)
                throw new ArgumentNullException("ConnectionOptions");
            var aziendeTable = ConfigDataSet.Aziende;
            var newRow = aziendeTable.NewAziendeRow();
            newRow.Nome = companyName;
            newRow.LicenseKey = licenseKey;
            aziendeTable.AddAziendeRow(newRow);
            // The row must be saved first so newRow.Id holds the id from the database, which then
            // names the new schema; an Id that another provider took meanwhile gives way to the
            // next free one.
            while (true)
            {
                try
                {
                    UpdateConfig(DataKeys.Aziende);
                    break;
                }
                catch (Exception ex) when (IsConflict(ex))
                {
                    // On a unique violation, the row takes MAX(Id) + 1 from config.Aziende and the
                    // save is retried. For example, if ids 1 to 6 are saved and the row held 6, it
                    // retries with 7. Any other exception leaves the loop and propagates.
                    using (var cn = (NpgsqlConnection)PostgreSQLDbHelpers.GetConnection(Database, ConnectionOptions))
                    using (var cmd = new NpgsqlCommand("SELECT MAX(Id) + 1 FROM config.Aziende", cn))
                    {
                        cn.Open();
                        newRow["Id"] = cmd.ExecuteScalar();
                    }
                }
            }
            // The new schema is named by the saved id and built from an empty companyDataSet.
            // Template data is then copied into it over the returned connection, which is disposed
            // afterwards.
            using (var connection = (NpgsqlConnection)PostgreSQLDbHelpers.CreateDatabaseSchema(Database, newRow.Id.ToString(), new companyDataSet(), ConnectionOptions, true, "templateamica"))
            {
                PostgreSQLDbHelpers.CopyData(template, newRow.Id.ToString(), connection);
            }

            return newRow.Id;
        }

        /// <summary>
        /// ToUniversalTime treats a DateTime of Kind Unspecified as local time and returns a Utc
        /// value unchanged.
        /// </summary>
        public override DateTime DatabaseDateTime(DateTime dateTime)
        {
            return dateTime.ToUniversalTime();
        }
    }
}
