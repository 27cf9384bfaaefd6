using System;
using System.Data;

namespace Lanterex20.Data.Core
{
    /// <summary>
    /// The tables of one company, in the order they are read and written (a parent before its
    /// children). Every table but Cancellazioni and Accessi is keyed by an Id that a new row gets
    /// at once, and every table carries the TimeStamp of its last write.
    /// </summary>
    public class companyDataSet : DataSet
    {
        public companyDataSet()
        {
            DataSetName = "companyDataSet";
            AddTable(this, "Anagrafiche", "Id", "Id", "RagioneSociale1", "RagioneSociale2", "Indirizzo", "Località", "CAP", "Provincia",
                "Email", "Telefono1", "Telefono2", "Fax", "Note", "NoteImportanti", "PartitaIVA", "CodiceFiscale",
                "IsCliente:Boolean", "IsFornitore:Boolean", "IsAgente:Boolean", "IsVettore:Boolean", "TimeStamp:DateTime");
            var articoli = AddTable(this, "Articoli", "Id", "Id", "Codice", "Nome", "DataInserimento:DateTime", "UMMovimenti", "UMInventario", "TimeStamp:DateTime");
            var listini = AddTable(this, "Listini", "Id", "Id", "Nome", "IdValuta:Int32", "DataCreazione:DateTime", "TipoListino:Int32", "CalcoloPrezzo:Int32", "TimeStamp:DateTime");
            var listiniArticoli = AddTable(this, "ListiniArticoli", "Id", "Id", "IdListino:Int32", "IdArticolo:Int32", "Prezzo:Decimal", "TimeStamp:DateTime");
            AddTable(this, "ZoneGeografiche", "Id", "Id", "Nome", "TimeStamp:DateTime");
            AddTable(this, "Cancellazioni", null, "TableName", "IdRecord:Int32", "TimeStamp:DateTime");
            AddTable(this, "Accessi", "TableName", "TableName", "TimeStamp:DateTime");
            // A new price list's or article's Id may change when saved; its prices follow through the
            // relation. The article's has no constraint: prices of an article deleted and saved alone
            // stay in the database, and must not keep the table from loading.
            Relations.Add("FK_Listini_ListiniArticoli", listini.Columns["Id"], listiniArticoli.Columns["IdListino"]);
            Relations.Add("FK_Articoli_ListiniArticoli", articoli.Columns["Id"], listiniArticoli.Columns["IdArticolo"], false);
        }

        /// <summary>
        /// Adds a table whose columns are given as "Name" (a string) or "Name:Type" (a System
        /// type); a key named "Id" is an Int32 numbered from 1 on, so a new row has its Id at once.
        /// </summary>
        internal static DataTable AddTable(DataSet dataSet, DataTable table, string key, params string[] columns)
        {
            foreach (var column in columns)
            {
                var parts = column.Split(':');
                var type = parts.Length > 1 ? Type.GetType("System." + parts[1]) : parts[0] == "Id" ? typeof(int) : typeof(string);
                var added = table.Columns.Add(parts[0], type);
                if (parts[0] == "Id") added.AutoIncrementSeed = 1;
                added.AutoIncrement = parts[0] == "Id";
            }
            if (key != null) table.PrimaryKey = new[] { table.Columns[key] };
            dataSet.Tables.Add(table);
            return table;
        }

        private static DataTable AddTable(DataSet dataSet, string name, string key, params string[] columns)
        {
            return AddTable(dataSet, new DataTable(name), key, columns);
        }
    }
}
