/*
 * Binds the inherited CompanyServiceBase operations to MovimentoMerceRiga, adding nothing.
 */
namespace Lanterex
{
    public class GiornaleMagazzinoService : CompanyServiceBase<MovimentoMerceRiga>
    {
    }
}
