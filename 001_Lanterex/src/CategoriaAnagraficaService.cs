namespace Lanterex
{
	/// <summary>
	/// Service class for all operations regarding <see cref="CategoriaAnagrafica"/> entities.
	/// </summary>
	/// <example>
	/// For examples, see the service classes for <see cref="ArticoloService"/>.
	/// </example>
	public class CategoriaAnagraficaService : CompanyServiceBase<CategoriaAnagrafica>
	{
	}
}
