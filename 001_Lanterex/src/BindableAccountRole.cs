/*
 * Pairs a stored role value with its display Description, for binding lists.
 */
namespace Lanterex
{
  public class BindableAccountRole
  {
    public string BindableValue { get; set; }

    public string Description { get; set; }
  }
}
