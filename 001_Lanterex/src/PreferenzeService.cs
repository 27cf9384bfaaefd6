/*
 * Keeps the inherited operations for Preferenze, except Add and Delete, which always throw
 * NotSupportedException.
 */
using System.Threading.Tasks;

namespace Lanterex
{
    public class PreferenzeService : CompanyServiceBase<Preferenze>
    {
        public override Task<Response<Preferenze>> Add(Preferenze instance, RequestSettings settings = null) => throw new System.NotSupportedException();
        public override Task<Response<Preferenze>> Delete(int id, RequestSettings settings = null) => throw new System.NotSupportedException();
    }
}
