// Stands in for Prism (Prism.Core): the key/value parameters of dialogs and navigation.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Prism.Common
{
    /// <summary>
    /// Prism's ParametersBase also enumerates its pairs and has an indexer, ContainsKey, Keys and
    /// GetValues, none of which this stub has.
    /// </summary>
    public abstract class ParametersBase
    {
        readonly List<KeyValuePair<string, object>> _entries = new List<KeyValuePair<string, object>>();

        protected ParametersBase() { }

        // Reads a query such as "?a=1&b=2"; an empty query gives no entries.
        protected ParametersBase(string query)
        {
            foreach (var pair in (query ?? "").TrimStart('?').Split(new[] { '&' }, StringSplitOptions.RemoveEmptyEntries))
            {
                int eq = pair.IndexOf('=');
                Add(Uri.UnescapeDataString(eq < 0 ? pair : pair.Substring(0, eq)), eq < 0 ? "" : Uri.UnescapeDataString(pair.Substring(eq + 1)));
            }
        }

        public int Count => _entries.Count;

        public void Add(string key, object value) => _entries.Add(new KeyValuePair<string, object>(key, value));

        public T GetValue<T>(string key)
        {
            TryGetValue(key, out T value);
            return value;
        }

        public bool TryGetValue<T>(string key, out T value)
        {
            foreach (var e in _entries.Where(e => e.Key == key))
            {
                value = (T)Convert(e.Value, typeof(T));
                return true;
            }
            value = default(T);
            return false;
        }

        static object Convert(object value, Type type)
        {
            var target = Nullable.GetUnderlyingType(type) ?? type;
            if (value == null) return type.IsValueType && target == type ? Activator.CreateInstance(type) : null;
            if (type.IsInstanceOfType(value)) return value;
            if (target.IsEnum && value is string s) return Enum.Parse(target, s);
            if (value is IConvertible) return System.Convert.ChangeType(value, target);
            throw new InvalidCastException($"Unable to convert the value of type '{value.GetType().FullName}' to '{type.FullName}'.");
        }
    }
}
