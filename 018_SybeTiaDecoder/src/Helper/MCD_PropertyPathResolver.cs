using SybeTia.CCLib.Helpers;
using SybeTia.Decoder.Attributes;
using System;
using System.Linq;
using System.Reflection;

namespace SybeTia.Decoder.Helper
{
    /// <summary>
    /// Walks a dotted path by reflection; any failure or hidden member gives empty instead of an
    /// exception.
    /// </summary>
    public static class MCD_PropertyPathResolver
    {
        /// <summary>
        /// Resolves a dotted property path on the given object and returns the final value
        /// as a string.
        /// Example path: "DOC.PROP.FileName"
        /// </summary>
        public static string GetPropertyPathValueAsString(object obj, string path)
        {
            try
            {
                if (obj == null || string.IsNullOrWhiteSpace(path))
                    return "";

                // The separator comes from DecoderManager; empty segments resolve to no property
                // and give empty.
                var parts = path.Split(DecoderManager.SeparatorCharString);
                object current = obj;

                for (int i = 0; i < parts.Length; i++)
                {
                    if (current == null)
                        return "";

                    var name = parts[i];
                    var type = current.GetType();

                    // Last segment: read it through a string indexer when the type has one.
                    if (i == parts.Length - 1)
                    {
                        // A string indexer on the last owner takes the segment as a key, so
                        // PROP.Material passes "Material" to the indexer.
                        var indexer = type.GetDefaultMembers()
                            .OfType<PropertyInfo>()
                            .FirstOrDefault(p => p.GetIndexParameters().Length == 1
                                && p.GetIndexParameters()[0].ParameterType == typeof(string)
                                && p.GetCustomAttribute<MCDIgnorePropertyAttribute>() == null);
                        if (indexer != null)
                            return ConvertToSafeString(indexer.GetValue(current, new object[] { name }));
                    }

                    // Normal property
                    var prop = GetPropertyIncludingInterfaces(type, name);
                    // Members marked MCDIgnoreProperty are unreachable from codes.
                    if (prop == null || prop.GetCustomAttribute<MCDIgnorePropertyAttribute>() != null)
                        return "";
                    // Static getters are invoked without an instance.
                    current = prop.GetValue(prop.GetGetMethod(nonPublic: true)?.IsStatic == true
                        ? null
                        : current);
                }

                // Paths ending on an object, not a simple value, yield empty.
                return ConvertToSafeString(current);
            }
            catch
            {
                return "";
            }
        }
        /// <summary>
        /// Simple types -> string.
        /// Complex types -> "".
        /// </summary>
        private static string ConvertToSafeString(object obj)
        {
            if (obj == null) return "";

            var t = obj.GetType();
            if (!IsSimple(t))
                return ""; // Complex object → Blank

            return ConvertToString(obj);
        }
        /// <summary>
        /// Searches the property on the type and all interfaces it implements.
        /// </summary>
        private static PropertyInfo GetPropertyIncludingInterfaces(Type type, string name)
        {
            // exact match from the concrete type first
            var prop = type.GetProperty(
                name,
                BindingFlags.Public | BindingFlags.Instance | BindingFlags.Static | BindingFlags.IgnoreCase);
            if (prop != null) return prop;

            // then every interface in the chain
            foreach (var itf in type.GetInterfaces())
            {
                prop = itf.GetProperty(
                    name,
                    BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase);
                if (prop != null) return prop;
            }

            return null;
        }

        private static bool IsSimple(Type type)
        {
            // Anything outside these, DateTime included, counts as complex and renders empty.
            return type.IsPrimitive
                || type == typeof(string)
                || type.IsEnum
                || type == typeof(decimal);
        }

        private static string ConvertToString(object obj)
        {
            if (obj is Enum)
                return obj.ToString();

            // Uses the current culture for numbers.
            return Convert.ToString(obj);
        }
    }

}
