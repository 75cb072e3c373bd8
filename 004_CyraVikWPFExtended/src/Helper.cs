using System;
using System.ComponentModel;
using System.Linq;

namespace CyraVik.WPF.Extended
{
    public static class Helper
    {
        /// <summary>
        /// Display text for any object: empty for null, the Description attribute for an enum
        /// value, otherwise ToString.
        /// </summary>
        public static string ToString2(this object obj)
        {
            if (obj is null)
            {
                return string.Empty;
            }
            if (obj is Enum)
            {
                // GetField returns null for an enum value with no named member (such as combined
                // flags), and ToString is then used instead.
                var attributes = obj.GetType().GetField(obj.ToString())?.GetCustomAttributes(typeof(DescriptionAttribute), false);
                var attribute = attributes?.FirstOrDefault() as DescriptionAttribute;
                if (attribute != null)
                {
                    return attribute.Description;
                }
                else
                {
                    return obj.ToString();
                }
            }
            return obj.ToString();
        }
    }
}
