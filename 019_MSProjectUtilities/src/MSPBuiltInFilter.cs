/*
 * Names of built-in filters; the BuiltIn extension for Filter enumerates every member and returns
 * true when a filter's Name equals a Description exactly, using ordinal, case-sensitive string
 * comparison.
 */
using System;
using System.ComponentModel;
using CyraVik.Common.TextServices;

namespace MSProjectUtilities
{
  [TypeConverter(typeof(EnumDescriptionTypeConverter))]
  public enum MSPBuiltInFilter
  {
    [Description("All Tasks")]
    AllTasks,
    [Description("Active Tasks")]
    ActiveTasks,
    [Description("Completed Milestones")]
    CompletedMilestones,
    [Description("Completed Tasks")]
    CompletedTasks,
    [Description("Critical")]
    Critical,
    /// <summary>
    /// The trailing ellipsis is part of the compared text, so removing it would make a filter with
    /// this name stop counting as built-in.
    /// </summary>
    [Description("Date Range...")]
    DateRange,
    [Description("Incomplete Tasks")]
    IncompleteTasks,
    [Description("Late Tasks")]
    LateTasks,
    [Description("Milestones")]
    Milestones,
    [Description("Summary Tasks")]
    SummaryTasks,
    [Description("Task Range...")]
    TaskRange,
    [Description("Tasks With Estimated Durations")]
    TasksWithEstimatedDurations,
    [Description("Using Resource...")]
    UsingResource,
    /// <summary>
    /// Resource filters share this enum with the task filters, and BuiltIn checks every member
    /// whichever kind of filter it is given.
    /// </summary>
    [Description("All Resources")]
    AllResources,
    [Description("Budget Resources")]
    BudgetResources,
    [Description("Cost Overbudget")]
    CostOverbudget,
    [Description("Group...")]
    Group,
    [Description("Non-budget Resources")]
    NonBudgetResources,
    [Description("Overallocated Resources")]
    OverallocatedResources,
    [Description("Resource Range...")]
    ResourceRange,
    /// <summary>
    /// The displayed text starts with "Resources -" even though the member name ends with
    /// Resources, so matching relies on the Description alone.
    /// </summary>
    [Description("Resources - Cost")]
    CostResources,
    [Description("Resources - Material")]
    MaterialResources,
    [Description("Resources - Work")]
    WorkResources,
    [Description("Work Overbudget")]
    WorkOverbudget
  }
}
