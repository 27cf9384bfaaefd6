/*
 * Builds list queries for type T. ListOptions holds paging values, sort keys and a flat list of
 * root filters, and each FilterBy can hold child filters, so filters form a tree whose nodes each
 * carry a Connector. Root filters come from AddFilter and free-standing ones from FilterUtils.
 * NewAggregateFilter wraps existing filters under a node with no property name. Every Add method
 * appends in call order without checking duplicates, and the returned object can receive further
 * children.
 */
using System.Collections.ObjectModel;
using System.Linq.Expressions;

namespace Lanterex
{
    public class FilterBy<T>
    {
        private List<FilterBy<T>> Childrens { get; } = new List<FilterBy<T>>();

        /// <summary>
        /// Constructors are internal, so code outside this assembly obtains filters only through
        /// ListOptions.AddFilter, AddChildFilter or FilterUtils.
        /// </summary>
        internal FilterBy(string propertyName, Operator @operator, object? value, Connector connector = Connector.And)
        {
            PropertyName = propertyName;
            Operator = @operator;
            Value = value;
            Connector = connector;
        }

        /// <summary>
        /// Grouping node: PropertyName and Value are left null, and Connector defaults to And;
        /// FilterUtils always passes Operator.EqualTo here.
        /// </summary>
        internal FilterBy(Operator @operator, Connector connector = Connector.And)
        {
            Operator = @operator;
            Connector = connector;
        }

        public string PropertyName { get; }

        public Operator Operator { get; }

        public object? Value { get; }

        public Connector Connector { get; }

        /// <summary>
        /// AsReadOnly wraps the live list, so a view taken earlier still shows children added
        /// afterwards.
        /// </summary>
        public ReadOnlyCollection<FilterBy<T>> Children
            => Childrens.AsReadOnly();

        public void AddChildFilter(FilterBy<T> filter)
            => Childrens.Add(filter);

        public FilterBy<T> AddChildFilter<TProperty>(Expression<Func<T, TProperty?>> expression, Operator op, object value, Connector connector = Connector.And)
        {
            // The cast requires the lambda body to be a member access such as x => x.Name. A
            // method call or constant body throws InvalidCastException, and for x => x.A.B only
            // the last member name, B, is kept.
            FilterBy<T> child = new(((MemberExpression)expression.Body).Member.Name, op, value, connector);
            Childrens.Add(child);
            return child;
        }

        public FilterBy<T> AddChildFilter(string propertyName, Operator op, object value, Connector connector = Connector.And)
        {
            FilterBy<T> child = new(propertyName, op, value, connector);
            Childrens.Add(child);
            return child;
        }
    }

    public class ListOptions<T> : ExpandOptions<T>, IListOptions<T>
    {
        /// <summary>
        /// Kept in insertion order, so the first sort added is the first entry of OrderBy.
        /// </summary>
        private List<OrderBy> OrderBys { get; } = new List<OrderBy>();

        private List<FilterBy<T>> FilterBys { get; } = new List<FilterBy<T>>();

        public int Skip { get; set; }

        public int Take { get; set; }

        public bool SkipTotalCount { get; set; }

        public ReadOnlyCollection<FilterBy<T>> FilterBy
            => FilterBys.AsReadOnly();

        public ReadOnlyCollection<OrderBy> OrderBy
            => OrderBys.AsReadOnly();

        public void AddSort(OrderBy orderBy)
            => OrderBys.Add(orderBy);

        /// <summary>
        /// Uses the same direct MemberExpression cast as AddChildFilter, with the same
        /// InvalidCastException for non-member bodies. Returns the new OrderBy so the caller can
        /// keep it.
        /// </summary>
        public OrderBy AddSort<TProperty>(Expression<Func<T, TProperty?>> expression, Direction direction = Direction.Ascending)
        {
            OrderBy orderBy = new(((MemberExpression)expression.Body).Member.Name, direction);
            OrderBys.Add(orderBy);
            return orderBy;
        }

        public OrderBy AddSort(string propertyName, Direction direction = Direction.Ascending)
        {
            OrderBy orderBy = new(propertyName, direction);
            OrderBys.Add(orderBy);
            return orderBy;
        }

        public void AddFilter(FilterBy<T> filter)
            => FilterBys.Add(filter);

        public FilterBy<T> AddFilter<TProperty>(Expression<Func<T, TProperty?>> expression, Operator op, object value, Connector connector = Connector.And)
        {
            // Unlike AddSort and AddChildFilter, this takes the name from
            // OptionsExtensions.GetPropertyName, the helper ExpandOptions also uses.
            FilterBy<T> filterBy = new(OptionsExtensions.GetPropertyName(expression), op, value, connector);
            FilterBys.Add(filterBy);
            return filterBy;
        }

        public FilterBy<T> AddFilter(string propertyName, Operator op, object value, Connector connector = Connector.And)
        {
            FilterBy<T> filterBy = new(propertyName, op, value, connector);
            FilterBys.Add(filterBy);
            return filterBy;
        }
    }

    /// <summary>
    /// Classe di utility
    /// </summary>
    public static class FilterUtils<T>
    {
        /// <summary>
        /// Crea un nuovo filtro, non appartenente a nessuna lista
        /// </summary>
        public static FilterBy<T> NewFilter<TProperty>(Expression<Func<T, TProperty?>> expression, Operator op, object value, Connector connector = Connector.And)
            => new(((MemberExpression)expression.Body).Member.Name, op, value, connector);

        /// <summary>
        /// Crea un nuovo filtro, non appartenente a nessuna lista
        /// </summary>
        public static FilterBy<T> NewFilter(string propertyName, Operator op, object value, Connector connector = Connector.And)
            => new(propertyName, op, value, connector);

        /// <summary>
        /// Crea un nuovo filtro genitore, non appartenente a nessuna lista
        /// </summary>
        /// <param name="children"></param>
        /// <param name="connector"></param>
        /// <returns></returns>
        public static FilterBy<T> NewAggregateFilter(IEnumerable<FilterBy<T>> children, Connector connector = Connector.And)
        {
            // The aggregate node gets Operator.EqualTo and no property; an empty children sequence
            // yields a node with no children.
            FilterBy<T> f = new(Operator.EqualTo, connector);

            foreach (FilterBy<T> child in children)
            {
                f.AddChildFilter(child);
            }

            return f;
        }
    }
}
