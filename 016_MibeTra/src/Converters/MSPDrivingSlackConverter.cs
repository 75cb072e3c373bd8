using MibeTra.Models;
using MSProjectUtilities;
using System;
using Microsoft.Office.Interop.MSProject;

namespace MibeTra.Converters
{
    /// <summary>
    /// A dependency row's driving slack in days of the active project, rounded to two places, e.g. "1.25d".
    /// </summary>
    public static class MSPDrivingSlackConverter
    {
        public static string Convert(MSPTaskDependency dependency)
        {
            Project project = dependency.Dependency.GetApplication().ActiveProject;
            double days = Math.Round(MSPDurationUtilities.ConvertMinutesToPrjDuration(dependency.DrivingSlackMinutes, PjFormatUnit.pjDays, project), 2);
            return string.Format("{0}{1}d", days, project.SpaceBeforeTimeLabels ? " " : "");
        }
    }
}
