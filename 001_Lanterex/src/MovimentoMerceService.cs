/*
 * Binds the inherited CompanyServiceBase operations to MovimentoMerce, adding nothing.
 */
namespace Lanterex
{
    public class MovimentoMerceService : CompanyServiceBase<MovimentoMerce>
    {
    }
}
