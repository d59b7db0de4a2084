/*
 * Returns the Description attribute text of the enum field named by the value, or the value's
 * ToString text when no such field or attribute exists.
 */
using System.ComponentModel;
using System.Reflection;

public static class EnumExtensions
{
    public static string GetDescription(this Enum value)
    {
        try
        {
            // Torna a busca por Reflection segura para nulos
            var field = value.GetType().GetField(value.ToString());
            // An undefined number or a combined flags value names no single field, so this is null
            // and the fallback is used.
            if (field != null)
            {
                var attribute = Attribute.GetCustomAttribute(field, typeof(DescriptionAttribute))
                                as DescriptionAttribute;
                if (attribute != null)
                    return attribute.Description;
            }
        }
        catch (Exception) { }

        // Fallback definitivo
        return value.ToString();
    }
}
