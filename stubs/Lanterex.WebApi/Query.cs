// Stand-in for the real Lanterex20 web API, not the real service: reads the list options the library
// writes (OptionsExtensions.ToQueryString): filter, order, selector, expand.
using System.Collections;
using System.Globalization;
using System.Reflection;

namespace Lanterex.WebApi;

public static class Query
{
    private static readonly IComparer<object> Comparer = Comparer<object>.Create((a, b) =>
        a is string x && b is string y ? string.Compare(x, y, StringComparison.OrdinalIgnoreCase) : System.Collections.Comparer.Default.Compare(a, b));

    /// <summary>
    /// The properties along a dotted path such as "Nazione.Nome".
    /// </summary>
    public static PropertyInfo[] Path(Type type, string path)
    {
        var properties = new List<PropertyInfo>();
        foreach (var name in path.Split('.'))
        {
            var property = type.GetProperty(name, BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase)
                ?? throw new ApiError(400, $"Unknown property '{path}'");
            properties.Add(property);
            type = property.PropertyType;
        }
        return properties.ToArray();
    }

    public static object Read(object value, PropertyInfo[] path)
    {
        foreach (var property in path)
            value = value == null ? null : property.GetValue(value);
        return value;
    }

    /// <summary>
    /// "Nome,-Data": ascending, or descending with a leading '-'. No order means by id.
    /// </summary>
    public static IEnumerable<T> Order<T>(IEnumerable<T> items, Type type, string order)
    {
        IOrderedEnumerable<T> sorted = null;
        foreach (var key in (order ?? "").Split(',', StringSplitOptions.RemoveEmptyEntries))
        {
            var path = Path(type, key.TrimStart('-'));
            Func<T, object> select = item => Read(item, path);
            var descending = key.StartsWith('-');
            sorted = sorted == null
                ? descending ? items.OrderByDescending(select, Comparer) : items.OrderBy(select, Comparer)
                : descending ? sorted.ThenByDescending(select, Comparer) : sorted.ThenBy(select, Comparer);
        }
        return sorted ?? items;
    }

    /// <summary>
    /// "A $eq 1 $and,[B $gt 2 $or,C $ct x] $and,D $ne null": each item carries the connector that
    /// joins it to the next one; items are joined from left to right.
    /// </summary>
    public static Func<object, bool> Filter(Type type, string filter)
    {
        Func<object, bool> result = null;
        string connector = null;
        foreach (var part in Split(filter))
        {
            var item = part.Trim();
            Func<object, bool> test;
            string next = null;
            if (item.StartsWith('['))
            {
                var end = item.LastIndexOf(']');
                test = Filter(type, item[1..end]);
                next = item[(end + 1)..].Trim();
            }
            else
            {
                foreach (var c in new[] { " $and", " $or" })
                    if (item.EndsWith(c)) { next = c.Trim(); item = item[..^c.Length]; }
                var words = item.Split(' ', 3);
                if (words.Length < 2) throw new ApiError(400, $"Invalid filter '{item}'");
                test = Leaf(type, words[0], words[1], words.Length > 2 ? words[2] : "");
            }
            var left = result;
            result = left == null ? test : connector == "$or" ? o => left(o) || test(o) : o => left(o) && test(o);
            connector = next;
        }
        return result ?? (_ => true);
    }

    private static IEnumerable<string> Split(string filter)
    {
        int depth = 0, start = 0;
        var quoted = false;
        for (var i = 0; i < filter.Length; i++)
        {
            if (filter[i] == '"') quoted = !quoted;
            else if (quoted) continue;
            else if (filter[i] == '[') depth++;
            else if (filter[i] == ']') depth--;
            else if (filter[i] == ',' && depth == 0) { yield return filter[start..i]; start = i + 1; }
        }
        if (start < filter.Length) yield return filter[start..];
    }

    private static Func<object, bool> Leaf(Type type, string property, string op, string text)
    {
        var path = Path(type, property);
        var value = Parse(text, path[^1].PropertyType);
        return op switch
        {
            "$eq" => o => Comparer.Compare(Read(o, path), value) == 0,
            "$ne" => o => Comparer.Compare(Read(o, path), value) != 0,
            "$lt" => o => Comparer.Compare(Read(o, path), value) < 0,
            "$gt" => o => Comparer.Compare(Read(o, path), value) > 0,
            "$lte" => o => Comparer.Compare(Read(o, path), value) <= 0,
            "$gte" => o => Comparer.Compare(Read(o, path), value) >= 0,
            "$ct" => o => Text(Read(o, path)).Contains(Text(value), StringComparison.OrdinalIgnoreCase),
            "$nct" => o => !Text(Read(o, path)).Contains(Text(value), StringComparison.OrdinalIgnoreCase),
            "$sw" => o => Text(Read(o, path)).StartsWith(Text(value), StringComparison.OrdinalIgnoreCase),
            "$ew" => o => Text(Read(o, path)).EndsWith(Text(value), StringComparison.OrdinalIgnoreCase),
            _ => throw new ApiError(400, $"Unknown operator '{op}'")
        };
    }

    private static string Text(object value) => Convert.ToString(value, CultureInfo.InvariantCulture) ?? "";

    /// <summary>
    /// Values as WriteFilter writes them: null, strings in quotes ("" for the empty string), enums
    /// as integers, dates as dd/MM/yyyy HH:mm:ss.
    /// </summary>
    public static object Parse(string text, Type type)
    {
        if (text == "null") return null;
        if (text == "\"\"") return "";
        if (text.Length > 1 && text[0] == '"' && text[^1] == '"') text = text[1..^1];
        type = Nullable.GetUnderlyingType(type) ?? type;
        try
        {
            if (type == typeof(string)) return text;
            if (type.IsEnum) return Enum.ToObject(type, int.Parse(text, CultureInfo.InvariantCulture));
            if (type == typeof(DateTime)) return DateTime.ParseExact(text, "dd/MM/yyyy HH:mm:ss", CultureInfo.InvariantCulture);
            if (type == typeof(Guid)) return Guid.Parse(text);
            return Convert.ChangeType(text, type, CultureInfo.InvariantCulture);
        }
        catch (Exception e) when (e is FormatException or InvalidCastException or OverflowException)
        {
            throw new ApiError(400, $"Invalid value '{text}' for {type.Name}");
        }
    }

    /// <summary>
    /// The entities as a filter, order or selector text reads them: where it names a property of a
    /// related object (e.g. "Marca.Nome"), copies with that object filled in by Expand.
    /// </summary>
    public static IEnumerable<IEntity> Related(Db db, int company, Type type, IEnumerable<IEntity> entities, string text)
    {
        var names = type.GetProperties().Where(p => typeof(IEntity).IsAssignableFrom(p.PropertyType) && text.Contains(p.Name + ".", StringComparison.OrdinalIgnoreCase)).Select(p => p.Name).ToArray();
        return names.Length == 0 ? entities : entities.Select(e =>
        {
            var copy = Db.Clone(e);
            Expand(db, company, copy, names);
            return copy;
        });
    }

    /// <summary>
    /// Fills each named navigation property that is empty: a single entity through its "{Name}Id"
    /// property, a list through the "{Owner}Id" property of its items.
    /// </summary>
    public static void Expand(Db db, int company, IEntity entity, IEnumerable<string> names)
    {
        foreach (var name in names)
        {
            var property = Path(entity.GetType(), name)[0];
            if (property.GetValue(entity) != null) continue;
            var type = property.PropertyType;
            if (typeof(IEntity).IsAssignableFrom(type))
                property.SetValue(entity, Db.Clone(db.Find(company, type, entity.GetType().GetProperty(property.Name + "Id")?.GetValue(entity) as int?)));
            else if (type.IsGenericType && type.GetGenericTypeDefinition() == typeof(List<>) && typeof(IEntity).IsAssignableFrom(type.GenericTypeArguments[0]))
            {
                var owner = type.GenericTypeArguments[0].GetProperty(entity.GetType().Name + "Id");
                var list = (IList)Activator.CreateInstance(type);
                foreach (var item in db.Set(company, type.GenericTypeArguments[0]).Values.Where(i => owner != null && Equals(owner.GetValue(i), entity.Id)))
                    list.Add(Db.Clone(item));
                property.SetValue(entity, list);
            }
        }
    }
}
