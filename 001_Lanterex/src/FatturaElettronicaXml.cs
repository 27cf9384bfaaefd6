/*
 * Stored XML text with its file name, the XML capped at 5 × 1048576 = 5,242,880 characters.
 */
using System.ComponentModel.DataAnnotations;

namespace Lanterex
{
    public class FatturaElettronicaXml: BaseEntity
    {
        public string FileName { get; set; }
        [StringLength(5 * 1048576)]
        public string Xml { get; set; }
    }
}
