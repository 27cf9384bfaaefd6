/*
 * Binds the inherited CompanyServiceBase operations to Giacenza, adding nothing.
 */
namespace Lanterex
{
    public class GiacenzaService : CompanyServiceBase<Giacenza>
    {
    }
}
