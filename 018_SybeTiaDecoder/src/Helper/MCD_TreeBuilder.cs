using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using SybeTia.Decoder.Attributes;

namespace SybeTia.Decoder.Helper
{
    /// <summary>
    /// Turns a live object into a TreeNode tree whose labels carry the current property values.
    /// </summary>
    public static class MCD_TreeBuilder
    {
        public static TreeNode BuildTree(object obj)
        {
            // Reference equality keeps objects that override Equals apart by identity.
            var visited = new HashSet<object>(ReferenceEqualityComparer.Instance);
            // obj must not be null here, since GetType on null throws; the root label is the
            // runtime type name.
            return BuildNode(obj, obj.GetType().Name, visited);
        }

        /// <summary>
        /// Construit un TreeNode pour un objet donné.
        /// </summary>
        /// <param name="obj">Objet à représenter.</param>
        /// <param name="label">Étiquette du nœud (nom de la propriété ou du type).</param>
        /// <param name="visited">Ensemble des objets déjà visités.</param>
        /// <returns>TreeNode représentant l'objet et ses propriétés.</returns>
        private static TreeNode BuildNode(object obj, string label, HashSet<object> visited)
        {
            var node = new TreeNode(label);

            // Gestion du cas null
            if (obj == null)
            {
                node.Text += ": <null>";
                return node;
            }

            var type = obj.GetType();

            // Pour les types simples, on ajoute directement la valeur au texte du nœud
            if (IsSimple(type))
            {
                node.Text += ": " + ConvertToString(obj);
                return node;
            }

            // Mémorise les objets de type référence visités
            if (!type.IsValueType)
            {
                if (!visited.Add(obj))
                {
                    node.Text += " : " + type.Name + " (already shown)";
                    return node;
                }
            }

            // Ajoute le type de l'objet dans le label (ex: Point3D : Point3D)
            node.Text += " : " + type.Name;

            foreach (var property in GetAllProperties(type))
            {
                // Ignore les propriétés marquées avec MCDIgnorePropertyAttribute
                if (property.GetCustomAttribute<MCDIgnorePropertyAttribute>() != null)
                {
                    continue;
                }

                object? value;
                try
                {
                    // Static getters are called with a null target and instance getters with obj.
                    // A getter that throws, including an indexer read without arguments, is caught
                    // below and the property gets no node at all.
                    value = property.GetValue(property.GetGetMethod(true)?.IsStatic == true ? null : obj);
                }
                catch
                {
                    continue;
                }

                // Gestion des valeurs nulles
                if (value == null)
                {
                    node.Nodes.Add(new TreeNode(property.Name + ": <null>"));
                    continue;
                }

                // Simple values become "Name: value" leaves. Anything else recurses, with the
                // property name as its label.
                if (IsSimple(value.GetType()))
                {
                    node.Nodes.Add(new TreeNode(property.Name + ": " + ConvertToString(value)));
                    continue;
                }

                node.Nodes.Add(BuildNode(value, property.Name, visited));
            }

            // Only the objects on the path to this node stay marked, so an object met again on
            // another branch (the document under DOC and under CUTLIST.PARENTDOC) is expanded
            // there too, and only a loop back to an ancestor stops.
            visited.Remove(obj);
            return node;
        }

        private static IEnumerable<PropertyInfo> GetAllProperties(Type type)
        {
            var properties = new List<PropertyInfo>();

            // Static properties are listed here too, not only instance ones. On a struct, those
            // returning the struct itself (DateTime.Now, DateTime.Date) are left out: value types
            // are not tracked as visited, so they would be expanded without end.
            properties.AddRange(type.GetProperties(BindingFlags.Public | BindingFlags.Instance | BindingFlags.Static)
                .Where(p => !(type.IsValueType && p.PropertyType == type)));

            foreach (var iface in type.GetInterfaces())
            {
                properties.AddRange(iface.GetProperties());
            }

            // Keeps the first property for each name. The type's own properties come before
            // interface ones, so a name declared in both shows the type's version.
            return properties.GroupBy(p => p.Name).Select(g => g.First());
        }

        private static bool IsSimple(Type type)
        {
            // decimal is not primitive, so it is listed explicitly. Structs such as DateTime are
            // not simple and are expanded into child nodes.
            return type.IsPrimitive
                || type == typeof(string)
                || type.IsEnum
                || type == typeof(decimal);
        }

        private static string ConvertToString(object obj)
        {
            // Enums print their member name. Other values go through Convert.ToString with the
            // current culture.
            if (obj is Enum)
                return obj.ToString();
            return Convert.ToString(obj);
        }
    }
}
