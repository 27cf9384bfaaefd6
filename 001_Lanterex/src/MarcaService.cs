/*
 * Binds the inherited CompanyServiceBase operations to Marca, adding nothing.
 */
namespace Lanterex
{
    public class MarcaService : CompanyServiceBase<Marca>
    {
    }
}
