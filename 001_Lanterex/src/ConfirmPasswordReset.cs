/*
 * Reset token, new password and login URL for completing a password reset.
 */
using System;

namespace Lanterex
{
  public class ConfirmPasswordReset
  {
    public string Token { get; set; }

    public string Password { get; set; }

    public Uri LoginUrl { get; set; }
  }
}
