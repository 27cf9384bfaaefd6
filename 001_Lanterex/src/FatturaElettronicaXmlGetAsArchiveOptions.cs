using Microsoft.AspNetCore.Mvc;

namespace Lanterex
{
    /// <summary>
    /// Date range for the archive; To is inclusive.
    /// </summary>
    public class FatturaElettronicaXmlGetAsArchiveByDateRangeOptions
    {
        /// <summary>
        /// Elenca dalla data
        /// </summary>
        public DateTime From { get; set; }

        /// <summary>
        /// Elenca fino a questa data inclusa
        /// </summary>
        public DateTime To { get; set; }

        /// <summary>
        /// Elenca documenti clienti o fornitori
        /// </summary>
        public ClasseDocumento ClasseDocumento { get; set; }
    }

    /// <summary>
    /// The list starts null and must be set before use.
    /// </summary>
    public class FatturaElettronicaXmlGetAsArchiveByFileNameOptions
    {
        /// <summary>
        /// Elenca documenti per file name
        /// </summary>
        public List<string> FileNames { get; set; } = null!;
    }
}
