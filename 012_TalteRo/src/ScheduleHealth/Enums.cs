/*
 * Shared choice lists for schedule health audits: how criteria are combined, which kind of object
 * is inspected, report orientation, comparison rules, evaluation conditions, legacy registry
 * setting names and where audit values come from. AuditRule and EvaluationCondition carry display
 * text in Description attributes.
 */
using CyraVik.Common.TextServices;
using System.ComponentModel;

namespace TalteRo.ScheduleHealth
{
    public enum AuditOperator
    {
        /// <summary>
        /// Undefined is member 0, so a default or uninitialised AuditOperator reads as Undefined
        /// rather than And.
        /// </summary>
        Undefined, And, Or
    }

    public enum InspectionObjectType
    {
        Tasks,
        Dependencies,
        Assignements,
        Resources,
        Calendars
    }

    public enum AuditReportOrientation
    {
        Horizontal, Vertical
    }
    [TypeConverter(typeof(EnumDescriptionTypeConverter))]
    public enum AuditRule
    {
        /// <summary>
        /// AuditRule has 18 members covering text, comparison, range, uniqueness and null tests,
        /// numbered 0 to 17 in this order.
        /// </summary>
        [Description("Begins With")] BeginsWith,
        [Description("Does Not Begin With")] DoesNotBeginWith,
        [Description("Contains")] Contains,
        [Description("Does Not Contain")] DoesNotContain,
        [Description("Is Contained Within")] IsContainedWithin,
        [Description("Ends With")] EndsWith,
        [Description("Does Not End With")] DoesNotEndWith,
        [Description("Equals")] Equals,
        [Description("Does Not Equal")] DoesNotEqual,
        [Description("Is Greater Than")] IsGreaterThan,
        [Description("Is Greater Than or Equal to")] IsGreaterThanOrEqualTo,
        [Description("Is Less Than")] IsLessThan,
        [Description("Is Less Than or Equal to")] IsLessThanOrEqualTo,
        [Description("Is Between")] IsBetween,
        [Description("Is Not Between")] IsNotBetween,
        [Description("Is Not Unique")] IsNotUnique,
        [Description("Is Null")] IsNull,
        [Description("Is Not Null")] IsNotNull
    }

    [TypeConverter(typeof(EnumDescriptionTypeConverter))]
    public enum EvaluationCondition
    {
        /// <summary>
        /// These six names repeat AuditRule members, but with different values: AuditRule.Equals is
        /// 7 while EvaluationCondition.Equals is 0, so converting between the two enums must go by
        /// name, not by number.
        /// </summary>
        [Description("Equals")] Equals,
        [Description("Does Not Equal")] DoesNotEqual,
        [Description("Is Greater Than")] IsGreaterThan,
        [Description("Is Greater Than or Equal to")] IsGreaterThanOrEqualTo,
        [Description("Is Less Than")] IsLessThan,
        [Description("Is Less Than or Equal to")] IsLessThanOrEqualTo
    }

    public enum OriginalBRASATECAuditRegistrySetting
    {
        IncludeInactiveTasks, ObserveExclusionFlag, IncludeMilestones, IncludeTasksNotBaselined, RunFor,
        ErrorLogField, ExclusionField, UseMSPCriticalPath
    }

    public enum BRASATECAuditValueRule
    {
        UseProjectField,
        UseStringValues
    }
}
