/*
 * Names of built-in tables; BuiltIn for Table returns true only when a table's Name equals one of
 * these descriptions exactly, with case and spacing significant.
 */
using System.ComponentModel;
using CyraVik.Common.TextServices;

namespace MSProjectUtilities
{
  [TypeConverter(typeof(EnumDescriptionTypeConverter))]
  public enum MSPBuiltInTable
  {
    [Description("Cost")]
    Cost,
    [Description("Entry")]
    Entry,
    [Description("Hyperlink")]
    Hyperlink,
    [Description("Schedule")]
    Schedule,
    [Description("Tracking")]
    Tracking,
    [Description("Variance")]
    Variance,
    [Description("Work")]
    Work,
    [Description("Summary")]
    Summary,
    [Description("Usage")]
    Usage,
    [Description("Earned Value")]
    EarnedValue,
    [Description("Earned Value Cost Indicators")]
    EarnedValueCostIndicators,
    [Description("Earned Value Schedule Indicators")]
    EarnedValueScheduleIndicators,
    [Description("Export")]
    Export,
    [Description("Rollup Table")]
    RollupTable,
    [Description("Baseline")]
    Baseline,
    [Description("Constraint Dates")]
    ConstraintDates,
    [Description("Delay")]
    Delay,
    /// <summary>
    /// The spaced hyphen is part of the compared text, so "Entry-Material Resources" would not
    /// match this entry.
    /// </summary>
    [Description("Entry - Material Resources")]
    EntryMaterialResources,
    [Description("Entry - Work Resources")]
    EntryWorkResources
  }
}
