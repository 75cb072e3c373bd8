/*
 * Names of built-in groups; BuiltIn for Group removes every "&" from the group's Name and then
 * compares the result exactly against each Description.
 */
using CyraVik.Common.TextServices;
using System;
using System.ComponentModel;

namespace MSProjectUtilities
{
  [TypeConverter(typeof(EnumDescriptionTypeConverter))]
  public enum MSPBuiltInGroup
  {
    /// <summary>
    /// Because ampersands are stripped first, a group named "&amp;No Group" would still match this
    /// entry, so descriptions here must never contain "&amp;".
    /// </summary>
    [Description("No Group")]
    NoGroup,
    /// <summary>
    /// The abbreviation "v." with its period must match the group name character for character
    /// after the ampersands are removed.
    /// </summary>
    [Description("Active v. Inactive")]
    ActiveVInactive,
    [Description("Auto Scheduled v. Manually Scheduled")]
    AutoScheduledVManuallyScheduled,
    [Description("Complete and Incomplete Tasks")]
    CompleteAndIncompleteTasks,
    [Description("Constraint Type")]
    ConstraintType,
    [Description("Critical")]
    Critical,
    [Description("Duration")]
    Duration,
    [Description("Duration then Priority")]
    DurationThenPriority,
    [Description("Milestones")]
    Milestones,
    [Description("Priority")]
    Priority,
    [Description("Priority Keeping Outline Structure")]
    PriorityKeepingOutlineStructure,
    [Description("Status")]
    Status,
    [Description("Assignments Keeping Outline Structure")]
    AssignmentsKeepingOutlineStructure,
    [Description("Complete and Incomplete Resources")]
    CompleteAndIncompleteResources,
    [Description("Resource Group")]
    ResourceGroup,
    [Description("Resource Type")]
    ResourceType,
    [Description("Standard Rate")]
    StandardRate,
    [Description("Resource")]
    Resource,
    [Description("Sprint")]
    Sprint
  }
}
