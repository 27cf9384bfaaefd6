namespace Lanterex
{
	/// <summary>
	/// Service class for all operations regarding the singleton company entity.
	/// </summary>
	public class AziendaService : ReadOnlyServiceBase<Azienda>
	{
	}
}
