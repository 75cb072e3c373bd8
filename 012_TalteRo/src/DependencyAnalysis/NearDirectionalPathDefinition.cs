/*
 * Same two members and labels as NearDrivingPathOption; the AnythingWithinXDays option is shown as
 * Slack Range.
 */
using System;
using System.ComponentModel;
using CyraVik.Common.TextServices;

namespace TalteRo.DependencyAnalysis
{
    [TypeConverter(typeof(EnumDescriptionTypeConverter))]
    public enum NearDirectionalPathDefinition
    {
        [Description("Next Closest Path")]
        NextClosestPath,
        [Description("Slack Range")]
        AnythingWithinXDays
    }
}
