namespace Lanterex
{
	/// <summary>
	/// Service class for all operations regarding <see cref="CausaleIva"/> entities.
	/// </summary>
	/// <example>
	/// For examples, see the service classes for <see cref="ArticoloService"/>.
	/// </example>
	public class CausaleIvaService : CompanyServiceBase<CausaleIva>
	{
	}
}
