/*
 * DataBase entity grouping Accounts on one CustomerServer, with a required Name.
 */
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;

namespace Lanterex
{
  public class DataBase : BaseEntity
  {
    public CustomerServer CustomerServer { get; set; }

    /// <summary>
    /// A new instance points at server id 1 unless this property is set.
    /// </summary>
    public int CustomerServerId { get; set; } = 1;

    public List<Account> Accounts { get; set; }

    [Required]
    [Display(Name = "Nome")]
    public string Name { get; set; }

    [Display(Name = "Descrizione")]
    public string Description { get; set; }

    public bool Active { get; set; }
  }
}
