/*
 * Turns a boolean into the fixed English words "Yes" or "No", with no localization applied.
 */
namespace MSProjectUtilities.Utilities
{
    public class MSPLanguageHelper
    {
        public static string ConvertBoolToYesOrNo(bool val)
        {
            if (val)
            {
                return "Yes";
            }
            else
            {
                return "No";
            }
        }
    }
}
