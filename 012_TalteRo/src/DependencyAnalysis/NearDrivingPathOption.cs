/*
 * Near path choice used by IFocusPointNearPath.PathOption; each member's label comes from its
 * Description.
 */
using System;
using System.ComponentModel;
using CyraVik.Common.TextServices;

namespace TalteRo.DependencyAnalysis
{
    [TypeConverter(typeof(EnumDescriptionTypeConverter))]
    public enum NearDrivingPathOption
    {
        [Description("Next Closest Path")]
        NextClosestPath,
        [Description("Slack Range")]
        AnythingWithinXDays
    }
}
