/*
 * Binds the inherited CompanyServiceBase operations to Spesa, adding nothing.
 */
namespace Lanterex
{
    public class SpesaService : CompanyServiceBase<Spesa>
    {
    }
}
