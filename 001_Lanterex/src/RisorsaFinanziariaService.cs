/*
 * Binds the inherited CompanyServiceBase operations to RisorsaFinanziaria, adding nothing.
 */
namespace Lanterex
{
    public class RisorsaFinanziariaService : CompanyServiceBase<RisorsaFinanziaria>
    {
    }
}
