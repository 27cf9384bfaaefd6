namespace Lanterex
{
	/// <summary>
	/// Service class for all operations regarding <see cref="CastellettoIva"/> entities.
	/// </summary>
	/// <example>
	/// For examples, see the service classes for <see cref="ArticoloService"/>.
	/// </example>
	public class CastellettoIvaService : CompanyServiceBase<CastellettoIva>
	{
	}
}
