/*
 * Holds a user name and password pair for authentication requests.
 */
namespace Lanterex
{
  public class Authenticate
  {
    public string UserName { get; set; }

    public string Password { get; set; }
  }
}
