/*
 * Exposes the inherited company-scoped read and write operations for Articolo entities, adding no
 * members of its own.
 */
namespace Lanterex
{
    public class ArticoloService : CompanyServiceBase<Articolo>
	{
	}
}
