/*
 * Request data for changing the password of the account identified by AccountId.
 */
namespace Lanterex
{
  public class AccountChangePassword
  {
    public int AccountId { get; set; }

    public string CurrentPassword { get; set; }

    public string NewPassword { get; set; }
  }
}
