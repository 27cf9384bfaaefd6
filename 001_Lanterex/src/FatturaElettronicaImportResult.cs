/*
 * Outcome of an electronic invoice import: optional document id, messages and outcome text.
 */
using System.Collections.Generic;

namespace Lanterex
{
    public class FatturaElettronicaImportResult
    {
        public int? DocumentoId { get; set; }
        public List<string> Messaggi { get; set; }
        public string Esito { get; set; }
        /// <summary>
        /// Ordinal, case-sensitive substring test on Esito; a null Esito throws instead of
        /// returning false.
        /// </summary>
        public bool IsSuccess => Esito.Contains("OK");
    }
}
