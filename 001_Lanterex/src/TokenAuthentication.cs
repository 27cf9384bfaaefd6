/*
 * An IAuthentication implementation holding a license key and a token.
 */
namespace Lanterex
{
  public class TokenAuthentication: IAuthentication
  {
    public string LicenseKey { get; set; }
    public string Token { get; set; }
  }
}
