/*
 * Company record with a required name and an optional license key that must parse as a GUID when
 * it is set.
 */
using System.ComponentModel.DataAnnotations;

namespace Lanterex
{
    public class Azienda : BaseEntity
    {
        [Required]
        public string Nome { get; set; }

        [ApiKey]
        public string LicenseKey { get; set; }
    }
}
