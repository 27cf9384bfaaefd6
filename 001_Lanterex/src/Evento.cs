/*
 * Entity for one recorded event. It holds the event name, the company it belongs to (stored in the
 * "schema" column), when it happened, the identifiers of the API caller and the object the event
 * concerns.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex
{
  public class Evento : BaseEntity
  {
    [Column("guid")]
    public Guid EventGuid { get; set; }

    public String Type { get; set; }

    [Column("schema")]
    public String CompanyId { get; set; }

    public DateTime DateTime { get; set; }

    public String ApiVersion { get; set; }

    public String ApplicationId { get; set; }

    public String ApiKey { get; set; }

    [DataType("string")]
    public Object Object { get; set; }
  }
}
