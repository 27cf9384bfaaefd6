/*
 * Role names kept as string constants. Each property read builds a new array, and both arrays list
 * only User and Admin, not Support or SuperUser.
 */
namespace Lanterex
{
  public static class AccountRoles
  {
    public const string User = "user";
    public const string Admin = "admin";
    public const string Support = "support";
    public const string SuperUser = "super";

    public static string[] AllowedClientValues => new[] {User, Admin};

    public static BindableAccountRole[] BindableAccountRoles => new[]
    {
      new BindableAccountRole {BindableValue = User, Description = "Utente"},
      new BindableAccountRole {BindableValue = Admin, Description = "Amministratore"},
    };
  }
}
