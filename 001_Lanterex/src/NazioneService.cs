/*
 * Binds the inherited CompanyServiceBase operations to Nazione, adding nothing.
 */
namespace Lanterex
{
    public class NazioneService : CompanyServiceBase<Nazione>
    {
    }
}
