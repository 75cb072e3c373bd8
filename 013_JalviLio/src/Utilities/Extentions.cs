/*
 * Two string helpers: one reads the custom name of a Project task field, the other takes the end
 * of a string.
 */
using Microsoft.Office.Interop.MSProject;

namespace JalviLio.Utilities
{
    public static class Extentions
    {
        public static string GetFieldCustomName(this Application PrjApp, string FieldBaseName)
        {
            try
            {
                // Any exception, including one raised through a null PrjApp, gives an empty
                // string, as does a null name.
                string CustomName = PrjApp.CustomFieldGetName((PjCustomField)PrjApp.FieldNameToFieldConstant(FieldBaseName, PjFieldType.pjTask));
                if (CustomName == null)
                {
                    return string.Empty;
                }
                return CustomName;
            }
            catch (System.Exception)
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// Example: "PlanText3".Right(5) gives "Text3". A length equal to or longer than the string
        /// returns it whole, and a negative length makes Substring throw.
        /// </summary>
        public static string Right(this string value, int length)
        {
            if (length >= value.Length)
            {
                return value;
            }
            return value.Substring(value.Length - length);
        }
    }
}
