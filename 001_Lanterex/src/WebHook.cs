/*
 * A webhook target for an optional company: an HTTPS URL, an enabled switch, a secret, a
 * description, and a list of event names validated with [Evento].
 */
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;

namespace Lanterex
{
    public class WebHook : BaseEntity
    {
        public int? AziendaId { get; set; }

        [HttpsUrl]
        public string Url { get; set; }

        public bool Enabled { get; set; }

        public string Secret { get; set; }

        public string Description { get; set; }

        [Evento]
        public List<string> Events { get; set; }
    }
}
