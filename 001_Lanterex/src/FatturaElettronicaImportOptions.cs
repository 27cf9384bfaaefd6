/*
 * Holds two optional import settings, a nullable date and a nullable identifier string.
 */
namespace Lanterex
{
    public class FatturaElettronicaImportOptions
    {
        public DateTime? DataConsegnaSdi { get; set; }

        public string? IdentificativoSdi { get; set; }
    }
}
