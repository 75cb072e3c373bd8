/*
 * Declares the field contracts for Project fields, plus enums whose members each carry a
 * [Description] label. IMSPField is the base: it pairs a base name with a PjField constant and
 * exposes a read-only FullName. The local, enterprise and displayable interfaces each extend it
 * with one concern: custom naming, data type, or visibility and caption. Every labelled enum is
 * tagged with EnumDescriptionTypeConverter alongside its per-member Description text.
 */
using EnumMarkupExtention;

using Microsoft.Office.Interop.MSProject;

using System.ComponentModel;

namespace MSProjectUtilities
{
    public interface IDisplayableMSPField : IMSPField
    {
        bool Visible { get; set; }
        string DisplayName { get; set; }
    }

    public interface IMSPEnterpriseField : IMSPField
    {
        MSPFieldDataTypes DataType { get; set; }
    }

    public interface IMSPField
    {
        string BaseName { get; set; }
        /// <summary>
        /// Has only a getter, so implementers derive it rather than accept it from callers.
        /// </summary>
        string FullName { get; }
        PjField FieldConstant { get; set; }
        string ToString();
    }

    public interface IMSPLocalField : IMSPField
    {
        string CustomName { get; set; }
        void Initialize(string baseName);
    }

    /// <summary>
    /// Gives the value kind of an enterprise field through IMSPEnterpriseField.DataType.
    /// </summary>
    public enum MSPFieldDataTypes
    {
        Text,
        Number,
        Flag,
        Date,
        Duration,
        Currecny
    }


    /// <summary>
    /// Each member has an explicit value, so reordering the list does not change the numbers; As
    /// Soon As Possible is 0 and As Late As Possible is 1 despite their written order.
    /// </summary>
    [TypeConverter(typeof(EnumDescriptionTypeConverter))]
    public enum PjConstraintType
    {

        [Description("As Late As Possible")]
        pjALAP = 1,
        [Description("As Soon As Possible")]
        pjASAP = 0,
        [Description("Finish No Earlier Than")]
        pjFNET = 6,
        [Description("Finish No Later Than")]
        pjFNLT = 7,
        [Description("Must Finish On")]
        pjMFO = 3,
        [Description("Must Start On")]
        pjMSO = 2,
        [Description("Start No Earlier Than")]
        pjSNET = 4,
        [Description("Start No Later Than")]
        pjSNLT = 5
    }


    /// <summary>
    /// The label enums from here on share one pattern: 0 is the shortest abbreviation, 1 a middle
    /// form and 2 the full word, for example d, dy and days.
    /// </summary>
    [TypeConverter(typeof(EnumDescriptionTypeConverter))]
    public enum PjDayLabelDisplay
    {

        [Description("d")]
        displayShort = 0,

        [Description("dy")]
        displayMiddle = 1,

        [Description("days")]
        displaylong = 2
    }

    [TypeConverter(typeof(EnumDescriptionTypeConverter))]
    public enum PjHourLabelDisplay
    {

        [Description("h")]
        displayShort = 0,

        [Description("hr")]
        displayMiddle = 1,

        [Description("hours")]
        displaylong = 2
    }

    [TypeConverter(typeof(EnumDescriptionTypeConverter))]
    public enum PjMinuteLabelDisplay
    {

        [Description("m")]
        displayShort = 0,

        [Description("min")]
        displayMiddle = 1,

        [Description("minutes")]
        displaylong = 2
    }

    [TypeConverter(typeof(EnumDescriptionTypeConverter))]
    public enum PjMonthLabelDisplay
    {
        [Description("mo")]
        displayShort = 0,

        [Description("mon")]
        displayMiddle = 1,

        [Description("months")]
        displaylong = 2
    }

    /// <summary>
    /// Values run 0 to 3, and each Description is the two-letter link code, such as FS for
    /// pjFinishToStart (1).
    /// </summary>
    [TypeConverter(typeof(EnumDescriptionTypeConverter))]
    public enum PjTaskLinkType
    {
        [Description("FF")]
        pjFinishToFinish = 0,

        [Description("FS")]
        pjFinishToStart = 1,

        [Description("SF")]
        pjStartToFinish = 2,

        [Description("SS")]
        pjStartToStart = 3
    }

    [TypeConverter(typeof(EnumDescriptionTypeConverter))]
    public enum PjWeekLabelDisplay
    {
        [Description("w")]
        displayShort = 0,

        [Description("wk")]
        displayMiddle = 1,

        [Description("weeks")]
        displaylong = 2
    }

    [TypeConverter(typeof(EnumDescriptionTypeConverter))]
    public enum PjYearLabelDisplay
    {
        [Description("y")]
        displayShort = 0,

        [Description("yr")]
        displayMiddle = 1,

        [Description("years")]
        displaylong = 2
    }
}
