/*
 * An IAuthentication implementation holding a user name and password as basic credentials.
 */
namespace Lanterex
{
  public class BasicAuthentication: IAuthentication
  {
    public string UserName { get; set; }
    public string Password { get; set; }
  }
}
