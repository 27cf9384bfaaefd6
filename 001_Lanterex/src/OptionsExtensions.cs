using System;
using System.Linq;
using System.Linq.Expressions;
using System.Text;

namespace Lanterex
{
    /// <summary>
    /// Provides extensions methods for the options classes in order to convert them into query string
    /// </summary>
    public static class OptionsExtensions
    {
        /// <summary>
        /// Returns a valid query string representing the current options
        /// </summary>
        /// <param name="options"></param>
        /// <returns></returns>
        public static string ToQueryString<T>(this IExpandOptions<T> options)
        {
            // A null Expand list gives an empty string; the list overload starts from this result
            // and strips the stray '&' it leaves behind.
            if (options.Expand == null)
                return string.Empty;

            var sb = new StringBuilder();

            // Empty names are skipped so no bare "expand=" pair is sent. Two entries "a" and "b"
            // give "expand=a&expand=b".
            foreach (var expandable in options.Expand.Where(expandable => expandable != string.Empty))
                sb.Append("expand=" + expandable + "&");

            return sb.ToString().TrimEnd('&');
        }

        /// <summary>
        /// Returns a valid query string representing the current options
        /// </summary>
        /// <param name="options"></param>
        /// <returns></returns>
        public static string ToQueryString(this DistinctOptions options)
        {
            var sb = new StringBuilder();

            // The selector is always written, even when Skip and Take are zero.
            sb.Append("selector=" + options.Selector.ToQueryString() + "&");

            // Zero counts as "not set", so a skip or take of zero is never sent.
            if (options.Skip != 0)
                sb.Append($"skip={options.Skip}&");
            if (options.Take != 0)
                sb.Append($"take={options.Take}&");

            // Each pair ends with '&', so only the final separator needs trimming. For selector
            // "Name", skip 10 and take 0 the result is "selector=Name&skip=10".
            return sb.ToString().TrimStart('&').TrimEnd('&');
        }

        /// <summary>
        /// Returns a valid query string representing the current options
        /// </summary>
        /// <param name="options"></param>
        /// <returns></returns>
        public static string ToQueryString<T>(this IListOptions<T> options)
        {
            // Starts from the expand part plus '&'. When there is nothing to expand this leaves a
            // leading '&', which the TrimStart at the end removes.
            var sb = new StringBuilder(((IExpandOptions<T>)options).ToQueryString() + "&");

            if (options.Skip != 0)
                sb.Append($"skip={options.Skip}&");
            if (options.Take != 0)
                sb.Append($"take={options.Take}&");
            // skipTotalCount is a flag with no value; it appears only when true.
            if (options.SkipTotalCount)
                sb.Append("skipTotalCount&");
            if (options.OrderBy.Count > 0)
                sb.Append(options.OrderBy.ToQueryString() + "&");
            if (options.FilterBy.Count > 0)
                sb.Append(options.FilterBy.ToQueryString() + "&");

            // Both ends are trimmed: the front for an empty expand part, the back for the last
            // appended pair.
            return sb.ToString().TrimStart('&').TrimEnd('&');
        }

        /// <summary>
        /// Returns a valid query string representing the current collection of filter objects
        /// </summary>
        public static string ToQueryString<T>(this System.Collections.Generic.IEnumerable<FilterBy<T>> filterBys)
        {
            var sb = new StringBuilder("filter=");
            foreach (var filterBy in filterBys)
                sb.Append(filterBy.ToQueryString() + ",");
            // Each filter carries its own trailing connector, so the connector after the last
            // filter has no right-hand side and is cut off before the final comma. For "A $eq 1
            // $and" and "B $gt 2 $and" the result is "filter=A $eq 1 $and,B $gt 2".
            return sb.ToString().TrimEnd("$and,").TrimEnd("$or,").TrimEnd(',').TrimEnd();
        }

        /// <summary>
        /// Returns a valid query string representing the current filter
        /// </summary>
        public static string ToQueryString<T>(this FilterBy<T> filter)
        {
            // A filter with no children is a leaf and is written as "property operator value
            // connector".
            if (filter.Children.Count == 0)
                return WriteFilter(filter);

            var sb = new StringBuilder("[");
            foreach (var child in filter.Children)
                sb.Append(child.ToQueryString() + ",");

            // The group is bracketed, with the last child's dangling connector removed. The
            // group's own connector, if any, follows the closing bracket, which links the group to
            // the next sibling.
            return (sb.ToString().TrimEnd("$and,").TrimEnd("$or,").TrimEnd(",").TrimEnd() + "] " + (filter.Connector == Connector.None ? "" : filter.Connector.ToQueryString())).TrimEnd();
        }

        /// <summary>
        /// Returns a valid query string representing the current collection of ordering objects
        /// </summary>
        private static string ToQueryString(this System.Collections.Generic.IEnumerable<OrderBy> orderBys)
        {
            var sb = new StringBuilder("order=");
            foreach (var orderBy in orderBys)
                sb.Append(orderBy.ToQueryString() + ",");
            return sb.ToString().TrimEnd(',');
        }

        /// <summary>
        /// Returns a valid query string representing the current order object
        /// </summary>
        private static string ToQueryString(this OrderBy orderBy)
        {
            // A leading '-' marks descending order; ascending has no prefix. For example "-Date".
            return (orderBy.Direction == Direction.Descending ? "-" : "") + orderBy.PropertyName;
        }

        /// <summary>
        /// Returns a valid query string representing the current operation
        /// </summary>
        /// <param name="op"></param>
        /// <returns></returns>
        public static string ToQueryString(this Operator op)
        {
            switch (op)
            {
                case Operator.EqualTo:
                    return "$eq";
                case Operator.NotEqualTo:
                    return "$ne";
                case Operator.LessThan:
                    return "$lt";
                case Operator.GreaterThan:
                    return "$gt";
                case Operator.LessThanOrEqualTo:
                    return "$lte";
                case Operator.GreaterThanOrEqualTo:
                    return "$gte";
                case Operator.Contains:
                    return "$ct";
                case Operator.DoesNotContain:
                    return "$nct";
                case Operator.StartsWith:
                    return "$sw";
                case Operator.EndsWith:
                    return "$ew";
                default:
                    // Any value not listed here, including an undefined cast value, cannot be
                    // written and throws.
                    throw new ArgumentOutOfRangeException();
            }
        }

        /// <summary>
        /// Returns a valid query string representing the current logical operation
        /// </summary>
        /// <param name="connector"></param>
        /// <returns></returns>
        public static string ToQueryString(this Connector connector)
        {
            switch (connector)
            {
                case Connector.And:
                    return "$and";
                case Connector.Or:
                    return "$or";
                default:
                    // Connector.None is not accepted here; WriteFilter and the group writer check
                    // for None before calling this method.
                    throw new ArgumentOutOfRangeException();
            }
        }
        /// <summary>
        /// Removes one trailing occurrence of value, and only when source really ends with it. The
        /// text in the middle of the string is never touched.
        /// </summary>
        private static string TrimEnd(this string source, string value)
        {
            if (source.EndsWith(value))
                return source.Remove(source.LastIndexOf(value, StringComparison.Ordinal));
            return source;
        }

        /// <summary>
        /// Returns a dotted property name from a lambda expression
        /// </summary>
        public static string GetPropertyName<T, TProperty>(Expression<Func<T, TProperty>> expression)
        {
            var propertyName = new StringBuilder();

            // The body must be a member access chain such as x => x.A.B; any other body shape
            // makes this cast throw.
            var expressionBody = (MemberExpression)expression.Body;
            // Walks from the outermost member inward, prepending each name. x.A.B gives "B.", then
            // "A.B.", and the last dot is trimmed.
            do
            {
                propertyName.Insert(0, ".");
                propertyName.Insert(0, expressionBody.Member.Name);
                expressionBody = expressionBody.Expression as MemberExpression;
            }
            while (expressionBody != null);

            return propertyName.ToString().TrimEnd('.');
        }

        /// <summary>
        /// Returns a valid query string representing the value of the filter
        /// </summary>
        internal static string WriteFilter<T>(FilterBy<T> filterBy)
        {
            object value = null;
            switch (filterBy.Value)
            {
                // A null value is sent as the literal word null.
                case null:
                    value = "null";
                    break;
                case Enum _:
                    // Enums are sent as their integer value, not their name.
                    value = (int)filterBy.Value;
                    break;
                case DateTime _:
                    // Dates use a fixed day-first format with 24-hour time, for example
                    // "31/12/2024 23:59:00".
                    value = ((DateTime)filterBy.Value).ToString("dd/MM/yyyy HH:mm:ss");
                    break;
                // Strings are escaped, so an '&' does not end the query parameter. The empty string
                // is quoted, so it stays visible as "", and so is one holding a comma or a space,
                // so it is not split.
                case string text:
                    value = Uri.EscapeDataString(text);
                    if (text.Length == 0 || text.IndexOfAny(new[] { ',', ' ' }) >= 0) value = $"\"{value}\"";
                    break;
                default:
                    value = filterBy.Value;
                    break;
            }

            // With no connector, the leaf has no trailing part, and TrimEnd removes the extra
            // space.
            var connector = filterBy.Connector == Connector.None ? "" : filterBy.Connector.ToQueryString();

            return $"{filterBy.PropertyName} {filterBy.Operator.ToQueryString()} {value} {connector}".TrimEnd();
        }
    }
}
