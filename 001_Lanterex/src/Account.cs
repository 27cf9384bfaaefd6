/*
 * Holds a login account linked to a DataBase through DataBaseId. Validation attributes check the
 * user name, password, email and role before the record is saved.
 */
using System.ComponentModel.DataAnnotations;

namespace Lanterex
{
  public class Account : BaseEntity
  {
    public int DataBaseId { get; set; }

    public string SubscriptionId { get; set; }

    public DataBase DataBase { get; set; }

    [Required]
    [Display(Name = "Nome utente")]
    [RegularExpression(@"^[a-z0-9_.-]{6,}$",
      ErrorMessage = "Sono consentiti almeno sei caratteri composti da lettere, numeri, '-', '_', '.' senza spazi.")]
    public string UserName { get; set; }

    /// <summary>
    /// The password needs eight or more characters drawn from letters, digits and @$!%*?&amp;, with
    /// at least one lowercase letter, one uppercase letter, one digit and one of those symbols.
    /// "Abcdef1!" passes and "abcdef1!" fails. There is no Required attribute, so a null or empty
    /// value is not rejected here.
    /// </summary>
    [RegularExpression(@"^(?=.*[a-z])(?=.*[A-Z])(?=.*\d)(?=.*[@$!%*?&])[A-Za-z\d@$!%*?&]{8,}$",
      ErrorMessage =
        "La password deve essere di almeno 8 caratteri e deve contenere almeno un numero, una lettera minuscola, una maiuscola, ed un carattere speciale (!@#$%^...)")]
    public string Password { get; set; }

    [Required]
    [EmailAddress]
    [Display(Name = "Indirizzo email")]
    public string EMail { get; set; }

    [Required]
    [AccountRole]
    [Display(Name = "Ruolo")]
    public string Role { get; set; }

    [Display(Name = "Nome e cognome")]
    public string NomeCognome { get; set; }
  }
}
