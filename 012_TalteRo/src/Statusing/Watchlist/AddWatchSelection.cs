/*
 * Ways to choose the tasks added to a watchlist: the current selection, zero-duration items, or
 * items whose Flag1 to Flag20 field is Yes. Display text for each choice is kept in Description
 * attributes.
 */
using CyraVik.Common.TextServices;
using System.ComponentModel;

namespace TalteRo.Statusing.Watchlist
{
    [TypeConverter(typeof(EnumDescriptionTypeConverter))]
    public enum AddWatchSelection
    {
        [Description("Selected Items")] SelectedItems,
        [Description("Zero Duration Items")] ZeroDurationItems,
        /// <summary>
        /// Flag1Yes has value 2 and each FlagNYes has value N + 1, so Flag20Yes is 21; any code
        /// that maps these values to flag fields by number has to allow for this offset.
        /// </summary>
        [Description("Flag1 = Yes")] Flag1Yes,
        [Description("Flag2 = Yes")] Flag2Yes,
        [Description("Flag3 = Yes")] Flag3Yes,
        [Description("Flag4 = Yes")] Flag4Yes,
        [Description("Flag5 = Yes")] Flag5Yes,
        [Description("Flag6 = Yes")] Flag6Yes,
        [Description("Flag7 = Yes")] Flag7Yes,
        [Description("Flag8 = Yes")] Flag8Yes,
        [Description("Flag9 = Yes")] Flag9Yes,
        [Description("Flag10 = Yes")] Flag10Yes,
        [Description("Flag11 = Yes")] Flag11Yes,
        [Description("Flag12 = Yes")] Flag12Yes,
        [Description("Flag13 = Yes")] Flag13Yes,
        [Description("Flag14 = Yes")] Flag14Yes,
        [Description("Flag15 = Yes")] Flag15Yes,
        [Description("Flag16 = Yes")] Flag16Yes,
        [Description("Flag17 = Yes")] Flag17Yes,
        [Description("Flag18 = Yes")] Flag18Yes,
        [Description("Flag19 = Yes")] Flag19Yes,
        [Description("Flag20 = Yes")] Flag20Yes
    }
}
