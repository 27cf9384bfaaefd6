/*
 * Binds the inherited CompanyServiceBase operations to Reparto, adding nothing.
 */
namespace Lanterex
{
    public class RepartoService : CompanyServiceBase<Reparto>
    {
    }
}
