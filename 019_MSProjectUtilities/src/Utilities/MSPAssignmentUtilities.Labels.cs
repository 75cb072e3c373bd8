/*
 * Turns assignment figures into display strings and picks the format from the resource type. Work
 * resources show percentages or hour durations. Material resources show rounded numbers. Other
 * types get per-day counts for peaks and empty strings elsewhere. Percent, cost and work inputs
 * that are not doubles are shown as zero.
 */
using Microsoft.Office.Interop.MSProject;
using CyraVik.Common.Globalization;
using System;

namespace MSProjectUtilities.Utilities
{
    public static partial class MSPAssignmentUtilities
    {
        public static string GetPeakLabel(Assignment a, double peakVal)
        {
            PjResourceTypes rt = a.ResourceType;
            if (rt == PjResourceTypes.pjResourceTypeWork)
            {
                return peakVal.ToString("P0");
            }

            // The peak is scaled by the project's hours per day and rounded to two places, e.g.
            // 0.5 at 8 hours per day gives 4, shown as "4/d".
            double dailyCount = Math.Round(peakVal * a.Task.ProjectObject().HoursPerDay, 2);

            string materialString = string.Empty;

            if (rt == PjResourceTypes.pjResourceTypeMaterial)
            {
                // Material peaks append the resource's material label, e.g. a label "tons" gives
                // "4 tons/d"; a blank label adds nothing.
                materialString = string.IsNullOrWhiteSpace(a.Resource.MaterialLabel) ? string.Empty : " " + a.Resource.MaterialLabel;
            }

            return string.Format("{0}{1}/d", dailyCount, materialString);
        }

        public static string GetPercentLabel(object percentVal)
        {
            if (percentVal is double val)
            {
                return val.ToFlexiblePercent();
            }
            else
            {
                return 0.0.ToFlexiblePercent();
            }
        }

        public static string GetCostString(object costVal, Project prj)
        {
            if (costVal is double val)
            {
                return prj.GetCurrencyString(val);
            }
            else
            {
                return prj.GetCurrencyString(0);
            }

        }

        public static string GetWorkLabel(PjResourceTypes resType, object workVal, Project prj)
        {
            double val = 0.0;
            if (workVal is double doubleVal)
            {
                val = doubleVal;
            }

            if (resType == PjResourceTypes.pjResourceTypeWork)
            {
                // Work resources use the value as minutes and format it in hours; non-double work
                // values count as 0.
                return ((int)val).ConvertDurationMinutesToDurationString(PjFormatUnit.pjHours, prj);
            }

            if (resType == PjResourceTypes.pjResourceTypeMaterial)
            {
                // Material work is rounded to two decimals, e.g. 2.456 becomes 2.46.
                return Math.Round(val, 2).ToString();
            }

            return string.Empty;
        }

        public static string GetUnitsLabel(PjResourceTypes resType, double unitsVal)
        {

            if (resType == PjResourceTypes.pjResourceTypeWork)
            {
                // P0 formats units as a whole percent, so 1.0 shows as 100 percent with the
                // culture's symbol.
                return unitsVal.ToString("P0");
            }

            if (resType == PjResourceTypes.pjResourceTypeMaterial)
            {
                return Math.Round(unitsVal, 2).ToString();
            }

            return string.Empty;
        }
    }
}
