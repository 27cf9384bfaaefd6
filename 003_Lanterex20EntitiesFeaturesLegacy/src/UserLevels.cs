/*
 * Two levels returned by GetUserLevel; default(UserLevels) is Admin, not User.
 */
namespace Lanterex20.Entities.Features.Legacy
{
    public enum UserLevels
    {
        Admin,
        User
    }
}
