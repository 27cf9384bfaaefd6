/*
 * An Account with a second, required password entry marked with PasswordMatch, for forms that ask
 * for the password twice.
 */
using System.ComponentModel.DataAnnotations;

namespace Lanterex
{
  public class AccountConfirmPassword : Account
  {
    [Required]
    [PasswordMatch]
    [Display(Name = "Conferma password", Description = "Deve essere uguale alla password già inserita.")]
    public string ConfirmPassword { get; set; }
  }
}
