namespace Lanterex
{
    /// <summary>
    /// Carries the list of document ids to export; it must be assigned before use, since it starts
    /// null.
    /// </summary>
    public class FatturaElettronicaExportOptions
    {
        /// <summary>
        /// Lista degli id dei documenti
        /// </summary>
        public List<int> DocumentoId { get; set; } = null!;
    }
}
