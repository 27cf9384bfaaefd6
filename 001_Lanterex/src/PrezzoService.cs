/*
 * Binds the inherited CompanyServiceBase operations to Prezzo, adding nothing.
 */
namespace Lanterex
{
    public class PrezzoService : CompanyServiceBase<Prezzo>
    {
    }
}
