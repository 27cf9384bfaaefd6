using System.Threading.Tasks;

namespace Lanterex
{
    /// <summary>
    /// Reads and writes the entities of a company.
    /// </summary>
    public interface ICompanyService<T> : IReadOnlyCompanyService<T> where T : IEntity
    {
        Task<Response<T>> Add(T instance, RequestSettings settings = null);

        Task<Response<T>> Update(T instance, RequestSettings settings = null);

        Task<Response<T>> Delete(int id, RequestSettings settings = null);

        Task<Response<T>> NewInstance(RequestSettings settings = null);
    }
}
