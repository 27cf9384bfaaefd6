/*
 * User name and return URL for requesting a password reset.
 */
using System;

namespace Lanterex
{
  public class RequestPasswordReset
  {
    public string UserName { get; set; }

    public Uri ReturnUrl { get; set; }
  }
}
