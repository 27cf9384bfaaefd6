// STAND-IN for the Lanterex.Admin licence check, which cannot be had here. It recognises no key:
// every key, null included, gets a licence that names no edition, so no feature is ever granted.
namespace Lanterex.Admin
{
    public class Licenza
    {
        /// <summary>Edition the licence is for; empty, as no key is recognised.</summary>
        public string ProductName { get; } = string.Empty;
    }

    public static class LicenzaUtils
    {
        public static Licenza GetLicense(string licenseKey, bool keepTrace)
        {
            return new Licenza();
        }
    }
}
