/*
 * Binds the inherited CompanyServiceBase operations to Produttore, adding nothing.
 */
namespace Lanterex
{
    public class ProduttoreService : CompanyServiceBase<Produttore>
    {
    }
}
