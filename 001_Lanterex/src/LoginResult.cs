/*
 * Login outcome: the Account, its base address, a cloud-active flag and a customer code.
 */
using System;

namespace Lanterex
{
  public class LoginResult
  {
    public Account Account { get; set; }

    public Uri BaseAddress { get; set; }

    public bool CloudActive { get; set; }

    public string CustomerCode { get; set; }
  }
}
