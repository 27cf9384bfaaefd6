/*
 * Binds the inherited CompanyServiceBase operations to Valuta, adding nothing.
 */
namespace Lanterex
{
    public class ValutaService : CompanyServiceBase<Valuta>
    {
    }
}
