/*
 * Binds the inherited CompanyServiceBase operations to GruppoMerceologico, adding nothing.
 */
namespace Lanterex
{
    public class GruppoMerceologicoService : CompanyServiceBase<GruppoMerceologico>
    {
    }
}
