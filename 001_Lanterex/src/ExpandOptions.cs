/*
 * Collects the property names to expand for type T, either from a member expression resolved by
 * OptionsExtensions.GetPropertyName or from a raw string. Expand is a read-only view that also
 * shows later additions, and duplicates are not filtered.
 */
using System.Collections.ObjectModel;
using System.Linq.Expressions;

namespace Lanterex
{
    public class ExpandOptions<T> : IExpandOptions<T>
    {
        private List<string> Expands { get; set; } = new List<string>();

        public ReadOnlyCollection<string> Expand
            => Expands.AsReadOnly();

        public void AddExpand<TProperty>(Expression<Func<T, TProperty?>> expression)
        {
            string propertyName = OptionsExtensions.GetPropertyName(expression);

            Expands.Add(propertyName);
        }

        public void AddExpand(string propertyName)
            => Expands.Add(propertyName);
    }
}
