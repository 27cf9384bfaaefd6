using System;
using System.Data;

namespace Lanterex20.Data.Core
{
    /// <summary>
    /// The config tables: Aziende, one row a company (its Id names the company's data), and
    /// Licenze, the licences of each company.
    /// </summary>
    public class ConfigDataSet : DataSet
    {
        public ConfigDataSet()
        {
            DataSetName = "ConfigDataSet";
            Aziende = (AziendeDataTable)companyDataSet.AddTable(this, new AziendeDataTable(), "Id", "Id", "Nome", "LicenseKey", "PartitaIVA");
            Licenze = companyDataSet.AddTable(this, new DataTable("Licenze"), "Id", "Id", "IdAzienda:Int32", "LicenseKey");
            // Deleting a company deletes its licences, which UpdateConfig then saves.
            Relations.Add("FK_Aziende_Licenze", Aziende.Columns["Id"], Licenze.Columns["IdAzienda"]);
        }

        public AziendeDataTable Aziende { get; }

        public DataTable Licenze { get; }

        public class AziendeDataTable : DataTable
        {
            public AziendeDataTable() : base("Aziende") { }

            public AziendeRow NewAziendeRow() => (AziendeRow)NewRow();

            public void AddAziendeRow(AziendeRow row) => Rows.Add(row);

            protected override Type GetRowType() => typeof(AziendeRow);

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) => new AziendeRow(builder);
        }

        public class AziendeRow : DataRow
        {
            internal AziendeRow(DataRowBuilder builder) : base(builder) { }

            public int Id => (int)this["Id"];

            public string Nome
            {
                get => this["Nome"] as string;
                set => this["Nome"] = value;
            }

            public string LicenseKey
            {
                get => this["LicenseKey"] as string;
                set => this["LicenseKey"] = value;
            }
        }
    }
}
