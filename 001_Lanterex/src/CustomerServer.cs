/*
 * Server entity with a name and a host string.
 */
namespace Lanterex
{
  public class CustomerServer : BaseEntity
  {
    public string Name { get; set; }

    public string Host { get; set; }
  }
}
