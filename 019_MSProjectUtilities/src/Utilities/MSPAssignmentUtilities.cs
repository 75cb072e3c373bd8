using System;
using System.Linq;
using System.Threading.Tasks;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities.Extensions;

namespace MSProjectUtilities.Utilities
{
    /// <summary>
    /// This static class is used to work with MS Project Assignment objects.
    /// </summary>
    public static partial class MSPAssignmentUtilities
    {
        /// <summary>
        /// Returns the latest Actual work date for an assignment.
        /// </summary>
        /// <param name="a"></param>
        /// <returns></returns>
        public static DateTime? GetAssignmentResumeDate(Microsoft.Office.Interop.MSProject.Assignment a)
        {
            // Stays null for a null assignment, or when no actuals exist and the assignment has
            // remaining value but no actual start.
            DateTime? result = null;

            if (a != null)
            {
                // Handle PPM Server work sync bug
                if (a.ActualValue() == 0)
                {
                    // If remaining value is 0 then finish date is resume date
                    if (a.RemainingValue() == 0)
                        result = a.Finish;
                    // If remaining value is not 0 and hasActualStart = true then actual start is resume date
                    else if (a.HasActualStart())
                        result = a.ActualStart;
                }
                else
                {
                    // Determine last TSV date of actual data
                    var ActualTSVDay = GetLastActualTSVDay(a);

                    // If remaining data is 0 then assignment is completed so no resume date
                    if (a.RemainingValue() == 0)
                        result = ActualTSVDay.StartDate;
                    // If assignment is not completed resume date = first working day after last TSV date for actual data
                    else
                    {
                        // The resource calendar wins when present; the task calendar is only the
                        // fallback.
                        Calendar ac = a.Resource.Calendar ?? a.Task.TaskCalendar();
                        DateTime tsvDate = ActualTSVDay.StartDate;
                        // On a nonworking TSV day wh may be 0, giving a one-minute step to the
                        // next working time.
                        double wh = MSPCalendarUtilities.GetCalendarDateWorkHours(ac, tsvDate);
                        // Adding the day's working minutes plus one lands one minute into the next
                        // working period; subtracting one minute below brings it back to that
                        // period's start. Example: 8 working hours gives 481 minutes.
                        double minutes = (wh * 60) + 1;
                        Microsoft.Office.Interop.MSProject.Application app = a.Task.ProjectObject().GetApplication();
                        // DateAdd and DateSubtract honour the chosen calendar, so the result skips
                        // nonworking time.
                        result = app.DateAdd(tsvDate, minutes, ac);
                        result = app.DateSubtract(result, 1, ac);

                        // If assignment has split parts and the resume date is not inside a split part, the start of the first split part after the last TSV date is the resume date
                        if (a.Task.SplitParts.Count > 1)
                        {
                            // Copied to a local so the lambda below captures a plain DateTime
                            // rather than the nullable result.
                            DateTime tempResumeDate = result.Value;
                            SplitPart[] splitparts = a.Task.SplitParts.ToArray();

                            // A split part covers the date when Start is at or before it and
                            // Finish is strictly after it.
                            if (!splitparts.Any(s => s.Start <= tempResumeDate && s.Finish > tempResumeDate))
                            {
                                // Sort by start date
                                splitparts = splitparts.OrderBy(s => s.Start).ToArray();

                                // Determine the first split part that starts after the last TSV date
                                SplitPart splitPart = splitparts.Where(sp => sp.Start > tsvDate).FirstOrDefault();

                                // Get date for resume date
                                if (splitPart != null)
                                    result = splitPart.Start;
                            }
                        }
                    }
                }
            }

            return result;
        }

        /// <summary>
        /// This method determines the last TSV that contains Actual data.
        /// </summary>
        /// <param name="a"></param>
        /// <returns></returns>
        private static TimeScaleValue GetLastActualTSVDay(Assignment a)
        {
            // Get TSVs to navigate through
            PjAssignmentTimescaledData pjAsgData;
            // Work resources carry actual work by day; every other resource type is read through
            // actual cost instead.
            if (a.ResourceType == PjResourceTypes.pjResourceTypeWork)
                pjAsgData = PjAssignmentTimescaledData.pjAssignmentTimescaledActualWork;
            else
                pjAsgData = PjAssignmentTimescaledData.pjAssignmentTimescaledActualCost;

            // Interop collections are 1-based, so the scan starts at Count and walks back toward
            // index 1.
            TimeScaleValues tsv = a.TimeScaleData(a.Start, a.Finish, pjAsgData, PjTimescaleUnit.pjTimescaleDays);
            int index = tsv.Count;
            bool found = false;
            double x;

            // Determine the TSV that has values
            do
            {
                // stopping conditions are when the TSV value is numeric or the first TSV is reached
                if (double.TryParse(tsv[index].Value.ToString(), out x) || index == 1)
                {
                    // If no day parses as a number, index 1 is returned anyway, so the caller gets
                    // the assignment's first day even when it holds no actuals.
                    found = true;
                }
                else
                {
                    // Days without actuals hold a non-numeric value, which is why TryParse failure
                    // means keep walking back.
                    index--;
                }
            } while (!found);

            // Return the last TSV date of actual data
            return tsv[index];
        }

        /// <summary>
        /// This method returns the last day with actuals.
        /// </summary>
        /// <param name="a"></param>
        /// <returns></returns>
        public static DateTime? GetLastDateOfActuals(Assignment a)
        {
            DateTime? d = null;

            if(a != null)
            {
                // With zero actuals no scan is done and null is returned, which avoids the index-1
                // fallback in GetLastActualTSVDay.
                if(a.ActualValue() != 0)
                {
                    var TSV = GetLastActualTSVDay(a);
                    d = TSV.StartDate;
                }
            }

            return d;
        }

        /// <summary>
        /// This method converts the Cost Rate Table integer value to a readable string.
        /// </summary>
        /// <param name="crtVal"></param>
        /// <returns></returns>
        public static string ConvertCostRateTableValueToString(int crtVal)
        {
            // Codes 0 to 4 map to tables A to E; any other code gives an empty string.
            if (crtVal == 0)
                return "A";
            if (crtVal == 1)
                return "B";
            if (crtVal == 2)
                return "C";
            if (crtVal == 3)
                return "D";
            if (crtVal == 4)
                return "E";

            return string.Empty;
        }

        /// <summary>
        /// This method converts the Work Contour integer value to a readable string.
        /// </summary>
        /// <param name="wcVal"></param>
        /// <returns></returns>
        public static string ConvertWorkContourValueToString(int wcVal)
        {
            // Codes are compared with the interop enum values, so unknown codes fall through to an
            // empty string.
            if (wcVal == (int)Microsoft.Office.Interop.MSProject.PjWorkContourType.pjFlat)
                return "Flat";
            if (wcVal == (int)Microsoft.Office.Interop.MSProject.PjWorkContourType.pjBackLoaded)
                return "Back Loaded";
            if (wcVal == (int)Microsoft.Office.Interop.MSProject.PjWorkContourType.pjFrontLoaded)
                return "Front Loaded";
            if (wcVal == (int)Microsoft.Office.Interop.MSProject.PjWorkContourType.pjDoublePeak)
                return "Double Peak";
            if (wcVal == (int)Microsoft.Office.Interop.MSProject.PjWorkContourType.pjEarlyPeak)
                return "Early Peak";
            if (wcVal == (int)Microsoft.Office.Interop.MSProject.PjWorkContourType.pjLatePeak)
                return "Late Peak";
            if (wcVal == (int)Microsoft.Office.Interop.MSProject.PjWorkContourType.pjBell)
                return "Bell";
            if (wcVal == (int)Microsoft.Office.Interop.MSProject.PjWorkContourType.pjTurtle)
                return "Turtle";
            if (wcVal == (int)Microsoft.Office.Interop.MSProject.PjWorkContourType.pjContour)
                return "Contoured";

            return string.Empty;
        }
    }
}
