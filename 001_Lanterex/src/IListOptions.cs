using System.Collections.ObjectModel;

namespace Lanterex
{
    public interface IListOptions<T> : IExpandOptions<T>, IPaginationOptions
    {
        bool SkipTotalCount { get; set; }

        ReadOnlyCollection<OrderBy> OrderBy { get; }

        ReadOnlyCollection<FilterBy<T>> FilterBy { get; }
    }
}
