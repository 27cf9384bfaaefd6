/*
 * Binds the inherited CompanyServiceBase operations to Magazzino, adding nothing.
 */
namespace Lanterex
{
    public class MagazzinoService : CompanyServiceBase<Magazzino>
    {
    }
}
