using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Linq;

namespace Lanterex20.Data.Core
{
    /// <summary>
    /// Reads and writes the config tables and the tables of the active company of one database.
    /// A provider supplies the connection, the data adapters and the commands of its engine; the
    /// rules of reading, saving and refetching live here.
    /// </summary>
    public abstract class DataProviderBase
    {
        private string database;
        private int activeCompanyId;
        private ConfigDataSet configDataSet;
        private companyDataSet companyData = new companyDataSet();
        // The tables read so far, with the time their last read began (the since of Refetch).
        private readonly Dictionary<DataTable, DateTime> lastRead = new Dictionary<DataTable, DateTime>();
        private DataTable deletions;
        private DbTransaction transaction;

        /// <summary>Where a server-based provider connects.</summary>
        public ConnectionOptions ConnectionOptions { get; set; }

        /// <summary>
        /// The database that holds the config and the companies; setting it drops what was read.
        /// </summary>
        public string Database
        {
            get { return database; }
            set { database = value; configDataSet = null; ResetCompany(); }
        }

        /// <summary>The company whose tables GetData serves; setting it drops what was read.</summary>
        public int ActiveCompanyId
        {
            get { return activeCompanyId; }
            set { activeCompanyId = value; ResetCompany(); }
        }

        /// <summary>The config tables, read on first use.</summary>
        public ConfigDataSet ConfigDataSet
        {
            get
            {
                if (configDataSet == null)
                {
                    var dataSet = new ConfigDataSet();
                    using (var connection = InitializeConnection(Database))
                    {
                        foreach (DataTable table in dataSet.Tables)
                        {
                            using (var adapter = InitializeConfigDataAdapter(table, connection)) adapter.Fill(table);
                        }
                    }
                    configDataSet = dataSet;
                }
                return configDataSet;
            }
        }

        /// <summary>The table name as the SQL of InitializeCommand must write it.</summary>
        public abstract string GetFullyQualifiedTableName(string tableName, int companyId);

        // Names a provider gives its own storage and dates; the rules here do not read them.
        protected abstract string CompanyDatabaseName { get; }
        protected abstract string ConfigDatabaseName { get; }
        public abstract string ConfigSchema { get; }
        public abstract string TemplatesSchema { get; }
        public abstract string CompanySchema(int companyId);

        public abstract string GetCancellazioniTableName(string tableName, int companyId);
        public abstract string GetDateAsSQLString(DateTime date);

        /// <summary>Whether UpdateCompany writes its tables in one transaction.</summary>
        protected abstract bool SupportsTransactions { get; }

        /// <summary>The name of the Id parameter in a company adapter's InsertCommand.</summary>
        protected abstract string PrimaryKeyParameterName { get; }

        public abstract void LogEvento(string type, string apiKey, string applicationId, string apiVersion, DateTime dateTime, string @object);

        /// <summary>A new, closed connection to the database.</summary>
        protected abstract IDbConnection InitializeConnection(string database);

        /// <summary>
        /// An adapter that reads (with a since parameter as its only select parameter when
        /// addSinceWhenParameter is true) and writes a company table, raising OnRowUpdated.
        /// </summary>
        protected abstract DbDataAdapter InitializeCompanyDataAdapter(DataTable table, IDbConnection connection, bool addSinceWhenParameter);
        protected abstract DbDataAdapter InitializeConfigDataAdapter(DataTable table, IDbConnection connection);

        /// <summary>
        /// An adapter on Cancellazioni: its select takes the table name and the since time (in
        /// this order) and reads IdRecord; its insert takes the TableName and IdRecord columns.
        /// </summary>
        protected abstract DbDataAdapter InitializeDeleteDataAdapter(IDbConnection connection, int companyId);

        /// <summary>A command whose text names columns in [brackets].</summary>
        protected abstract DbCommand InitializeCommand(IDbConnection connection, string commandText);

        /// <summary>Whether the error says a key was already taken by another writer.</summary>
        protected abstract bool IsConflict(Exception ex);

        public abstract int AddCompany(string companyName, string licenseKey, string vatId);

        /// <summary>A column name as the engine hands it back in a result set.</summary>
        protected abstract string GetColumnName(string column);

        public abstract void DeleteCompany(int companyId);

        /// <summary>A time as the database stores it (TimeStamp columns and the since filter).</summary>
        public abstract DateTime DatabaseDateTime(DateTime dateTime);

        /// <summary>
        /// A view of the table, read from the database on first use together with the tables it
        /// hangs from and its child tables, then kept: edits made on it are saved by UpdateCompany.
        /// Each call gets a view of its own, so a filter or sort set on one stays there.
        /// </summary>
        public DataView GetData(DataKeys key)
        {
            var table = companyData.Tables[TableName(key)];
            if (table == null) return new DataView(ConfigDataSet.Tables[key.ToString()]);
            Load(table);
            return new DataView(table);
        }

        /// <summary>The table a key serves: Clienti are the Anagrafiche.</summary>
        private static string TableName(DataKeys key) => (key == DataKeys.Clienti ? DataKeys.Anagrafiche : key).ToString();

        private void Load(DataTable table)
        {
            foreach (DataRelation relation in table.ParentRelations) Load(relation.ParentTable);
            if (lastRead.ContainsKey(table)) return;
            var since = DatabaseDateTime(DateTime.Now);
            using (var connection = InitializeConnection(Database))
            using (var adapter = InitializeCompanyDataAdapter(table, connection, false))
            {
                adapter.Fill(table);
            }
            lastRead[table] = since;
            foreach (DataRelation relation in table.ChildRelations) Load(relation.ChildTable);
        }

        private void ResetCompany()
        {
            companyData = new companyDataSet();
            lastRead.Clear();
        }

        /// <summary>
        /// Writes the added, changed and deleted rows of the table (and of its child tables when
        /// alsoChildren is true) and records the deleted Ids in Cancellazioni. A config key saves
        /// that config table.
        /// </summary>
        public void UpdateCompany(DataKeys key, bool alsoChildren)
        {
            var table = companyData.Tables[TableName(key)];
            if (table == null)
            {
                UpdateConfig(key);
                return;
            }
            var tables = new List<DataTable> { table };
            if (alsoChildren) tables.AddRange(table.ChildRelations.Cast<DataRelation>().Select(r => r.ChildTable));
            using (var connection = InitializeConnection(Database))
            {
                connection.Open();
                deletions = new DataTable("Cancellazioni");
                deletions.Columns.Add("TableName", typeof(string));
                deletions.Columns.Add("IdRecord", typeof(int));
                transaction = SupportsTransactions ? (DbTransaction)connection.BeginTransaction() : null;
                var saved = false;
                try
                {
                    foreach (var t in tables)
                    {
                        var now = DatabaseDateTime(DateTime.Now);
                        foreach (DataRow row in t.Rows)
                        {
                            if ((row.RowState == DataRowState.Added || row.RowState == DataRowState.Modified) && t.Columns.Contains("TimeStamp")) row["TimeStamp"] = now;
                        }
                        using (var adapter = InitializeCompanyDataAdapter(t, connection, false))
                        {
                            Enlist(adapter.InsertCommand, adapter.UpdateCommand, adapter.DeleteCommand);
                            adapter.Update(t);
                        }
                    }
                    saved = true;
                }
                finally
                {
                    // Without a transaction the rows deleted before a failure stay deleted, so
                    // they are recorded all the same.
                    if ((saved || transaction == null) && deletions.Rows.Count > 0)
                    {
                        using (var adapter = InitializeDeleteDataAdapter(connection, ActiveCompanyId))
                        {
                            Enlist(adapter.InsertCommand);
                            adapter.Update(deletions);
                        }
                    }
                    if (transaction != null)
                    {
                        if (saved) transaction.Commit(); else transaction.Rollback();
                        transaction.Dispose();
                    }
                    transaction = null;
                    deletions = null;
                }
            }
        }

        private void Enlist(params DbCommand[] commands)
        {
            foreach (var command in commands) if (command != null) command.Transaction = transaction;
        }

        /// <summary>Writes the added, changed and deleted rows of the config tables, in this order.</summary>
        public void UpdateConfig(params DataKeys[] keys)
        {
            using (var connection = InitializeConnection(Database))
            {
                foreach (var key in keys)
                {
                    var table = ConfigDataSet.Tables[key.ToString()];
                    using (var adapter = InitializeConfigDataAdapter(table, connection)) adapter.Update(table);
                }
            }
        }

        /// <summary>Saves the name and VAT id of a company's Aziende row.</summary>
        public void SetCompanyVatIdAndName(int companyId, string vatId, string name)
        {
            var row = (ConfigDataSet.AziendeRow)ConfigDataSet.Aziende.Rows.Find(companyId);
            row.Nome = name;
            row["PartitaIVA"] = vatId;
            UpdateConfig(DataKeys.Aziende);
        }

        /// <summary>
        /// Re-reads, into the same tables, the rows that were written and removes the rows that
        /// were deleted since each table was last read; rows added here and not yet saved stay.
        /// </summary>
        public void Refetch()
        {
            var tables = companyData.Tables.Cast<DataTable>().Where(lastRead.ContainsKey).ToList();
            var since = new Dictionary<DataTable, DateTime>(lastRead);
            using (var connection = InitializeConnection(Database))
            {
                // Parents come first, so a new child finds its parent row.
                foreach (var table in tables)
                {
                    lastRead[table] = DatabaseDateTime(DateTime.Now);
                    using (var adapter = InitializeCompanyDataAdapter(table, connection, true))
                    {
                        adapter.SelectCommand.Parameters[0].Value = since[table];
                        adapter.Fill(table);
                    }
                }
                using (var adapter = InitializeDeleteDataAdapter(connection, ActiveCompanyId))
                {
                    // Children go first, so a parent's removal finds no child left to cascade to.
                    foreach (var table in tables.Where(t => t.Columns.Contains("Id")).Reverse())
                    {
                        adapter.SelectCommand.Parameters[0].Value = table.TableName;
                        adapter.SelectCommand.Parameters[1].Value = since[table];
                        var deleted = new DataTable();
                        adapter.Fill(deleted);
                        foreach (DataRow record in deleted.Rows)
                        {
                            var row = table.Rows.Find(record[GetColumnName("IdRecord")]);
                            if (row == null || row.RowState == DataRowState.Added) continue;
                            if (row.RowState != DataRowState.Deleted) row.Delete();
                            row.AcceptChanges();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Raised by the company adapters for each row written. A deleted row is noted for
        /// Cancellazioni; a new row whose Id another writer took gets the next free Id (its
        /// children in every relation follow) and is written again.
        /// </summary>
        protected void OnRowUpdated(object sender, RowUpdatedEventArgs e)
        {
            var table = e.Row.Table;
            if (e.StatementType == StatementType.Delete && e.Errors == null && deletions != null && table.Columns.Contains("Id"))
            {
                deletions.Rows.Add(table.TableName, e.Row["Id", DataRowVersion.Original]);
            }
            else if (e.StatementType == StatementType.Insert && e.Errors != null && IsConflict(e.Errors))
            {
                var children = table.ChildRelations.Cast<DataRelation>().SelectMany(r => e.Row.GetChildRows(r), (r, child) => new { Column = r.ChildColumns[0], Row = child }).ToList();
                while (true)
                {
                    using (var command = InitializeCommand(e.Command.Connection, "SELECT MAX([Id]) FROM " + GetFullyQualifiedTableName(table.TableName, ActiveCompanyId)))
                    {
                        command.Transaction = transaction;
                        var taken = command.ExecuteScalar();
                        var local = table.Compute("MAX(Id)", null);
                        e.Row["Id"] = Math.Max(taken is DBNull ? 0 : Convert.ToInt32(taken), local is DBNull ? 0 : Convert.ToInt32(local)) + 1;
                    }
                    ((IDataParameter)e.Command.Parameters[PrimaryKeyParameterName]).Value = e.Row["Id"];
                    try
                    {
                        e.Command.ExecuteNonQuery();
                        break;
                    }
                    catch (Exception ex) when (IsConflict(ex))
                    {
                    }
                }
                foreach (var child in children) child.Row[child.Column] = e.Row["Id"];
                e.Row.AcceptChanges();
                e.Status = UpdateStatus.SkipCurrentRow;
            }
        }
    }
}
