/*
 * Turns an object graph into a URL query string by reflection: BuildQueryString starts an empty
 * name-value collection and AddPropertiesToQuery recurses through dictionaries, collections,
 * simple values and public properties, building keys as prefix.Name, prefix[key] or prefix[index].
 */
using System.Collections;
using System.Collections.Specialized;
using System.Reflection;
using System.Web;

namespace SybeTia.CLib.Helpers
{
    public class UrlQueryGenerator
    {
        public static string BuildQueryString(object parameters)
        {
            if (parameters == null)
                return string.Empty;

            var query = HttpUtility.ParseQueryString(string.Empty);

            AddPropertiesToQuery(query, parameters, null);

            // The collection's ToString URL-encodes and joins the pairs, so new { a = 1, tags =
            // new[] { "x", "y" } } yields keys a, tags[0] and tags[1]; with no pairs the result is
            // empty, not "?".
            return query.Count > 0 ? $"?{query}" : string.Empty;
        }

        private static void AddPropertiesToQuery(NameValueCollection query, object? obj, string? prefix)
        {
            if (obj == null)
                return;

            Type type = obj.GetType();

            if (type.IsEnum)
            {
                query.Add(prefix, Convert.ToInt32(obj).ToString());
                return;
            }

            // Dictionaries are tested before plain collections because they are enumerable too.
            if (obj is IDictionary dict)
            {
                foreach (DictionaryEntry entry in dict)
                {
                    string? key = prefix == null ? entry.Key.ToString() : $"{prefix}[{entry.Key}]";
                    AddPropertiesToQuery(query, entry.Value, key);
                }
                return;
            }

            // Strings are excluded because they enumerate as characters.
            if (obj is IEnumerable enumerable && !(obj is string))
            {
                int index = 0;
                foreach (var item in enumerable)
                {
                    var key = $"{prefix}[{index}]";
                    AddPropertiesToQuery(query, item, key);
                    index++;
                }
                return;
            }

            if (type.IsPrimitive || type == typeof(string) || type == typeof(DateTime) ||
                type == typeof(DateTimeOffset) || type == typeof(decimal) || type == typeof(Guid))
            {
                // Dates use the round-trip "o" format, booleans lowercase text, and other values
                // the invariant culture, so 1.5m is written 1.5 whatever the current culture.
                var value = obj switch
                {
                    DateTime dt => dt.ToString("o"), // formato ISO 8601
                    DateTimeOffset dto => dto.ToString("o"),
                    bool b => b ? "true" : "false",
                    _ => Convert.ToString(obj, System.Globalization.CultureInfo.InvariantCulture)
                };

                // An empty string value adds no pair.
                if (!string.IsNullOrEmpty(value))
                {
                    query.Add(prefix, value.ToString());
                }
                return;
            }

            if (Nullable.GetUnderlyingType(type) != null)
            {
                AddPropertiesToQuery(query, obj, prefix);
                return;
            }

            if (type.IsEnum)
            {
                query.Add(prefix, obj.ToString());
                return;
            }

            foreach (PropertyInfo prop in type.GetProperties(BindingFlags.Public | BindingFlags.Instance))
            {
                if (prop.GetIndexParameters().Length > 0)
                    continue;

                // A property whose getter throws is skipped without any trace.
                try
                {
                    object? value = prop.GetValue(obj);
                    if (value == null)
                        continue;

                    var key = prefix == null ? prop.Name : prefix + "." + prop.Name;

                    // An empty collection still gets a key with the literal value []: Ids = new
                    // int[0] gives the pair Ids=[].
                    if (value is IEnumerable array && !(value is string) && !array.GetEnumerator().MoveNext())
                    {
                        // It's an empty array or empty IEnumerable
                        query.Add(key, "[]");
                        continue;
                    }


                    AddPropertiesToQuery(query, value, key);

                }
                catch
                {
                }
            }
        }
    }
}
