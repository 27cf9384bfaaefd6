using System.Collections.Generic;
using System.Threading.Tasks;

namespace Lanterex
{
    /// <summary>
    /// Reads entities that are not company entities.
    /// </summary>
    public interface IReadOnlyService<T> where T : IEntity
    {
        Task<Response<T>> Get(int id, ExpandOptions<T> expandOptions = null, bool refresh = false, RequestSettings settings = null);

        Task<Response<List<T>>> List(ListOptions<T> options = null, bool refresh = false, RequestSettings settings = null);
    }
}
