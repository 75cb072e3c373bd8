/*
 * Extension that returns a property's display name: the text of its first DescriptionAttribute,
 * inherited ones included, or else the plain property name.
 */
using System.ComponentModel;
using System.Linq;
using System.Reflection;

namespace CyraVik.WPF.Extended
{
    public static class Reflection
    {
        public static string GetName(this PropertyInfo info)
        {
            // A null PropertyInfo yields an empty string instead of throwing.
            if (info == null)
            {
                return string.Empty;
            }
            var attributes = info.GetCustomAttributes(typeof(DescriptionAttribute), true);
            if (attributes.Length > 0)
            {
                var descriptionAttribute = attributes.First() as DescriptionAttribute;
                return descriptionAttribute.Description;
            }
            return info.Name;
        }
    }
}
