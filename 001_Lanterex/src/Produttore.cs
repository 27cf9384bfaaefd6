/*
 * Entity holding only a required name of up to 60 characters.
 */
namespace Lanterex;

using System.ComponentModel.DataAnnotations;

public class Produttore : BaseEntity
{
	#region Properties

	[StringLength(60)]
	[Required]
	public string Nome { get; set; }
	#endregion
}
