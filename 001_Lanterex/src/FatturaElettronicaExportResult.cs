/*
 * Result of an electronic invoice export: file name, XML text and errors.
 */
using System.Collections.Generic;

namespace Lanterex
{
    public class FatturaElettronicaExportResult
    {
        public string FileName { get; set; }
        /// <summary>
        /// True only while Errori is null; even an empty list makes the result invalid.
        /// </summary>
        public bool Valido => Errori == null;
        public List<string> Errori { get; set; }
        public string Xml { get; set; }
    }
}
