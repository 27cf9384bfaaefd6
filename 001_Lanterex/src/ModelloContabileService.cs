/*
 * Binds the inherited CompanyServiceBase operations to ModelloContabile, adding nothing.
 */
namespace Lanterex
{
    public class ModelloContabileService : CompanyServiceBase<ModelloContabile>
    {
    }
}
