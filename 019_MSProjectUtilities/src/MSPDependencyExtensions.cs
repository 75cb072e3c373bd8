/*
 * Extension helpers for MS Project task dependency links. ToArray and ToIList turn a dependency
 * collection into .NET arrays or lists. DateDriver reports which date of the predecessor drives a
 * link. The lag helpers detect elapsed lag, format lag text and convert lag to minutes. Duration
 * formatting goes to MSPDurationUtilities and slack goes to MSPDependencyUtilities.
 */
using Microsoft.Office.Interop.MSProject;
using System;
using System.Collections.Generic;
using System.Linq;
using MSP = Microsoft.Office.Interop.MSProject;

namespace MSProjectUtilities
{
    public static class MSPDependencyExtensions
    {
        public static MSP.Application GetApplication(this MSP.TaskDependency pjThing)
        {
            MSP.Application a = null;
            try { a = pjThing.Application; }
            catch (System.Exception exA) {  }

            if (a == null)
            {
                a = MSPApplicationUtilities.GetMSPProjectApplication();
            }

            return a;
        }
        public static MSP.TaskDependency[] ToArray(this MSP.TaskDependencies TaskDependencies)
        {
            // A null collection yields an empty array rather than null.
            MSP.TaskDependency[] ret = new MSP.TaskDependency[0];
            if (TaskDependencies != null)
            {
                ret = new MSP.TaskDependency[TaskDependencies.Count];
                for (int i = 0; i < TaskDependencies.Count; i++)
                {
                    // One based index, not zero
                    ret[i] = TaskDependencies[i + 1];
                }
                // Null entries are dropped, so the result can be shorter than Count.
                ret = ret.Where(td => td != null).ToArray();
            }
            return ret;
        }
        public static IList<MSP.TaskDependency> ToIList(this MSP.TaskDependencies TaskDependencies)
        {
            List<MSP.TaskDependency> ret = new List<MSP.TaskDependency>();
            foreach (MSP.TaskDependency td in TaskDependencies) { ret.Add(td); }
            return ret;
        }

        public static StartOrFinish DateDriver(this MSP.TaskDependency tDep)
        {
            // A null dependency throws instead of returning a default driver.
            if (tDep == null) { throw new System.Exception(); }
            // Finish-to-start and finish-to-finish links depend on the predecessor's finish. Every
            // other link type maps to Start.
            if (tDep.Type == PjTaskLinkType.pjFinishToStart || tDep.Type == PjTaskLinkType.pjFinishToFinish)
            {
                return StartOrFinish.Finish;
            }
            else
            {
                return StartOrFinish.Start;
            }
        }
        public static bool IsLagElapsed(this MSP.TaskDependency tDep)
        {
            if (tDep == null) { return false; }
            return MSPDurationUtilities.IsDurationFormatElapsed(tDep.LagType);
        }
        public static int DrivingSlack(this MSP.TaskDependency tDep, bool useFromCalendar = false) => MSPDependencyUtilities.GetDrivingSlack(tDep, useFromCalendar);
        public static string LagString(this MSP.TaskDependency tDep)
        {
            string ret = string.Empty;
            if (tDep == null) { return ret; }
            else
            {
                // The lag text is formatted in the context of the predecessor task's project.
                ret = MSPDurationUtilities.ConvertDurationMinutesToDurationString(tDep.Lag, tDep.LagType, tDep.From.ProjectObject());
            }
            return ret;
        }
        public static int LagMinutes(this MSP.TaskDependency dep)
        {
            // A percent lag is a share of the predecessor's scheduled duration. For example, a Lag
            // of 50 with a ScheduledDuration of 480 gives 50 / 100 * 480 = 240, with any fraction
            // truncated by the cast. Other lag types return Lag unchanged.
            if (dep.LagType == PjFormatUnit.pjMinutePercent)
                return (int)(dep.Lag / 100.0 * dep.From.ScheduledDuration);
            else
                return dep.Lag;
        }
    }
}
