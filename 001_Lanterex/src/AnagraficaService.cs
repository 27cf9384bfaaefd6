namespace Lanterex
{
    /// <summary>
    /// Provides specific crud methods for the <see cref="Anagrafica"/> entity
    /// </summary>
    public class AnagraficaService: CompanyServiceBase<Anagrafica>
    {
    }
}
