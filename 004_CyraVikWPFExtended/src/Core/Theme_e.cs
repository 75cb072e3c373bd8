/*
 * Gives one flat list of theme names for every themed control. The values are numbered by
 * position, so inserting a name renumbers every later one.
 */
namespace CyraVik.WPF.Core
{
    /// <summary>
    /// The themes the controls pick their styles for; each control family reads its own subset.
    /// </summary>
    public enum Theme_e
    {
        /// <summary>
        /// Enum names are case-sensitive, so Light, LIGHT and light are three distinct values, and
        /// a control only matches the spellings it checks.
        /// </summary>
        Default, Light, Dark, Black, Colorful, Classic, Custom, Office, Undefined, UNDEFINED, AUTOMATIC, Follow_Application,
        LIGHT, DARK, BLACK, LIGHT_AccentColors, LIGHT_ViewScreenColors, WINDOWS, WINDOWS_DARK,
        light, dark, black, lightBlue, darkBlue, lightGreen, none,
        LightGreen, LightGreen2, LightOrange, DarkOrange, Blackout, SemiDark, VeryDark, Dynamic,
        MacLight, MacDark, MacBlack, MacVIP, OfficeVIP, O365Enterprise, OSDefault, OSDefaultDark,
        Office07, Office10, Office13, Office16, Office19, Office_2010, Office_2013, Office_2015, Office_2019,
        Office2013Black, Office2013Dark, OfficeColourful, OfficeDarkGray, OfficeLight, OfficeLightGray,
        VS2010, VS2012, VisualStudio, Windows11, Windows11Dark, Windows11Light
    }
}
