/*
 * Binds the inherited CompanyServiceBase operations to Prestazione, adding nothing.
 */
namespace Lanterex
{
    public class PrestazioneService : CompanyServiceBase<Prestazione>
    {
    }
}
