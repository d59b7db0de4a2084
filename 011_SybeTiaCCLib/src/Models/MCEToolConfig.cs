/*
 * Holds a named tool configuration as MCProperty entries that are looked up by name.
 * GetPropertyValue returns a property's Value directly, or unwraps nested values on request.
 * SetPropertyValue writes to the first property with that name.
 */
using SybeTia.CCLib.Const;
using SybeTia.CLib.Helpers;
using Newtonsoft.Json.Linq;

namespace SybeTia.CCLib.Models
{
    public class MCEToolConfig
    {
        public string ID { get; set; } = Guid.NewGuid().ToString();
        public string Name { get; set; }
        public List<MCProperty> Properties { get; set; } = [];
        public bool StartingUpDefault { get; set; } = false;

        public object? GetPropertyValue(string name, bool getResolvedValue = false)
        {
            if (getResolvedValue)
            {
                // When no property matches, this starts as a plain new object, so the resolved
                // call returns that object rather than null.
                object? resultProp = Properties.Where(prop => prop.Name == name).FirstOrDefault(new object());
                // Unwraps until no rule applies: a single-element JArray becomes its MCProperty, a
                // single-element array becomes its element, and an MCProperty becomes its Value.
                // For example, an Option property yields its chosen option's own Value.
                while (true)
                {
                    if (resultProp is JArray jarrayProp && jarrayProp.Count == 1) { resultProp = jarrayProp.First().ToObject<MCProperty>(); continue; }
                    if (resultProp is MCProperty[] arrayProp && arrayProp.Length == 1) { resultProp = arrayProp[0]; continue; }
                    if (resultProp is MCProperty mcProp) { resultProp = mcProp.Value; continue; }
                    break;
                }
                return resultProp;
            }
            else return Properties.Where(prop => prop.Name == name).FirstOrDefault()?.Value;
        }
        public T? GetPropertyValue<T>(string name, bool getResolvedValue = false) { if (GetPropertyValue(name, getResolvedValue) is T resultValue) return resultValue; return default; }

        public void SetPropertyValue(string name, object value)
        {
            foreach (var prop in Properties) if (prop.Name == name) { prop.Value = value; break; }
        }

        public override string ToString() => Name;
    }
}
