using System.Threading.Tasks;

namespace Lanterex
{
    /// <summary>
    /// Reads and writes entities that are not company entities.
    /// </summary>
    public interface IService<T> : IReadOnlyService<T> where T : IEntity
    {
        Task<Response<T>> Add(T instance, RequestSettings settings = null);

        Task<Response<T>> Update(T instance, RequestSettings settings = null);

        Task<Response<T>> Delete(int id, RequestSettings settings = null);
    }
}
