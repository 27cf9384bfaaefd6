/*
 * Binds the inherited CompanyServiceBase operations to Taglia, adding nothing.
 */
namespace Lanterex
{
    public class TagliaService : CompanyServiceBase<Taglia>
    {
    }
}
