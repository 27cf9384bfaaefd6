using System.Collections.ObjectModel;

namespace Lanterex
{
    public interface IExpandOptions<T>
    {
        ReadOnlyCollection<string> Expand { get; }
    }
}
