/*
 * Pairs an optional id and a file name with a StyleSheet.
 */
namespace Lanterex
{
    public class FatturaElettronicaXmlStyleSheetData
    {
        public int? Id { get; set; }
        public string FileName { get; set; }
        public StyleSheet StyleSheet { get; set; }
    }
}
