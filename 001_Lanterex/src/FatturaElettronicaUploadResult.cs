/*
 * Outcome of an electronic invoice upload: messages and outcome text.
 */
using System.Collections.Generic;

namespace Lanterex
{
    public class FatturaElettronicaUploadResult
    {
        public List<string> Messaggi { get; set; }
        public string Esito { get; set; }
        /// <summary>
        /// Same test as the import result; a null Esito throws.
        /// </summary>
        public bool IsSuccess => Esito.Contains("OK");
    }
}
