using System.Collections.Generic;
using System.Threading.Tasks;

namespace Lanterex
{
    /// <summary>
    /// Reads the entities of a company.
    /// </summary>
    public interface IReadOnlyCompanyService<T> where T : IEntity
    {
        Task<Response<T>> Get(int id, ExpandOptions<T> options = null, bool refresh = false, RequestSettings settings = null);

        Task<Response<List<T>>> List(ListOptions<T> options = null, bool refresh = false, RequestSettings settings = null);

        Task<Response<List<DistinctPropertyGroup>>> Distinct(DistinctOptions options, bool refresh = false, RequestSettings settings = null);
    }
}
