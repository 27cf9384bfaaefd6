namespace Lanterex
{
    /// <summary>
    /// Provides specific crud methods for the <see cref="AreaGeografica"/> entity
    /// </summary>
    public class AreaGeograficaService: CompanyServiceBase<AreaGeografica>
    {
    }
}
