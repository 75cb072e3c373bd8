/*
 * Extension methods on Project interop assignments that read their fields in null-tolerant ways.
 * They cover unique-ID seed adjustment, finding the host Application, turning an Assignments
 * collection into an array, remaining and actual work-or-cost values, resume dates, and
 * date-presence checks. Several checks build on one another: IsInProgress uses HasActualStart and
 * HasActualFinish, HasBaseline uses HasDate, and ExpectedResume relies on RemainingValue.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities.Utilities;
using System;
using System.Collections.Generic;

namespace MSProjectUtilities.Extensions
{
    #region Microsoft.Office.Interop.MSProject.Assignment Extension Methods
    public static partial class MSPAssignmentExtensions
    {
        /// <summary>
        /// Any UniqueID of 2097152 or more is treated as already seeded and returned unchanged;
        /// smaller IDs get 2097152 added, so 5 becomes 2097157.
        /// </summary>
        public static int UniqueIDWithSeedValueAdded(this Assignment a)
        {
            if (a == null)
                return 0;

            int iUniqueID = a.UniqueID;
            if ((iUniqueID / 2097152) >= 1)
                // Task seed value is already added
                return iUniqueID;
            else
                // Need to add seed value
                return iUniqueID + 2097152;
        }

        /// <summary>
        /// This is the inverse of UniqueIDWithSeedValueAdded: 2097157 becomes 5, while 5 is
        /// returned as is, so calling it on an already unseeded ID has no effect.
        /// </summary>
        public static int UniqueIDWithSeedValueSubtracted(this Assignment a)
        {
            if (a == null)
                return 0;

            int iUniqueID = a.UniqueID;
            if ((iUniqueID / 2097152) >= 1)
                // Task seed value is present
                return iUniqueID - 2097152;
            else
                // Task seed value is not present
                return iUniqueID;
        }

        /// <summary>
        /// A null pjThing or a failing COM property read both land in the catch. Either way the
        /// method falls back to the application lookup in MSPApplicationUtilities.
        /// </summary>
        public static Application GetApplication(this Assignment pjThing)
        {
            Application app;
            try
            {
                app = pjThing.Application;
            }
            catch
            {
                app = null;
            }

            if (app == null)
                app = MSPApplicationUtilities.GetMSPProjectApplication();
            return app;
        }
        /// <summary>
        /// A null collection yields an empty array rather than null, so callers can iterate without
        /// checking.
        /// </summary>
        public static Assignment[] ToArray(this Assignments aCollection)
        {
            List<Assignment> aList = new List<Assignment>();

            if (aCollection != null)
            {
                foreach (Assignment aThing in aCollection)
                {
                    aList.Add(aThing);
                }
            }

            return aList.ToArray();
        }

        public static int RemainingWorkMinutesInt(this Assignment a)
        {
            if (a == null)
                return 0;
            if (a.ResourceType != PjResourceTypes.pjResourceTypeWork)
                return 0;   // We are only worried about work resource remaining work minutes

            // RemainingWork goes through a string round trip. A whole number parses directly,
            // while a decimal such as 12.5 fails int.TryParse and is truncated to 12 by the double
            // path.
            string data = a.RemainingWork.ToString();

            if (string.IsNullOrWhiteSpace(data))
                return 0;
            if (int.TryParse(data, out var iRemainingWorkMinutes))
                return iRemainingWorkMinutes;
            if (double.TryParse(data, out double dRemainingWorkMinutes))
                // Result has decimals
                return (int)dRemainingWorkMinutes;

            // Not a number -- just return zero
            return 0;
        }
        /// <summary>
        /// Work resources report remaining work, and every other resource type falls through to
        /// remaining cost. The two results are therefore in different units.
        /// </summary>
        public static double RemainingValue(this Assignment a)
        {
            if (a == null)
                return 0.0;

            if (a.ResourceType == PjResourceTypes.pjResourceTypeWork)
                return a.RemainingWork;

            return a.RemainingCost;
        }
        /// <summary>
        /// This follows the same split as RemainingValue, giving actual work for work resources and
        /// actual cost otherwise.
        /// </summary>
        public static double ActualValue(this Assignment a)
        {
            if (a == null)
                return 0.0;

            if (a.ResourceType == PjResourceTypes.pjResourceTypeWork)
                return a.ActualWork;

            return a.ActualCost;
        }

        public static DateTime? Resume(this Assignment a)
        {
            return MSPAssignmentUtilities.GetAssignmentResumeDate(a);
        }

        public static DateTime? ExpectedResume(this Assignment a, DateTime statusDate)
        {
            DateTime? expectedResume = null;
            if (a != null)
            {
                dynamic start = a.Start;
                dynamic finish = a.Finish;
                // A resume date is computed only when the status date falls inside [Start, Finish)
                // and something remains. In every other case the method returns null.
                if ((start <= statusDate) && (finish > statusDate) && (RemainingValue(a) > 0.0))
                {
                    // The resource calendar is preferred, and the task's calendar is used only
                    // when the resource has none.
                    Calendar calendar = a.Resource.Calendar;
                    if (calendar == null)
                        calendar = a.Task.TaskCalendar();

                    expectedResume = MSPTaskUtilities.GetExpectedResumeDate(a.Task, statusDate, calendar);
                }
            }
            return expectedResume;
        }

        public static bool HasActualStart(this Assignment a)
        {
            if (a == null)
                return false;

            DateTime startDate;
            // The result is true only when the field's string form parses as a date, so any
            // non-date value counts as no actual start.
            if (DateTime.TryParse(a.ActualStart.ToString(), out startDate))
                return true;

            return false;
        }
        public static bool HasActualFinish(this Assignment a)
        {
            if (a == null)
                return false;

            DateTime actualFinish;
            if (DateTime.TryParse(a.ActualFinish.ToString(), out actualFinish))
                return true;

            return false;
        }

        public static bool HasBaseline(this Assignment a)
        {
            // Both baseline start and baseline finish must hold dates. Having only one of them
            // counts as no baseline.
            if (a.HasDate(PjAssignmentField.pjAssignmentBaselineStart) && a.HasDate(PjAssignmentField.pjAssignmentBaselineFinish))
                return true;
            return false;
        }
        public static bool HasDate(this Assignment a, PjAssignmentField dateField)
        {
            if (DateTime.TryParse(a.GetField(dateField), out DateTime _))
                return true;
            return false;
        }
        public static bool IsInProgress(this Assignment a)
        {
            if (a == null)
                return false;

            // An assignment is in progress when it has started but has not finished.
            if ((a.HasActualStart()) && (!a.HasActualFinish()))
                return true;
            return false;
        }
    }
    #endregion Microsoft.Office.Interop.MSProject.Assignment Extension Methods
}
