/*
 * Wraps a Microsoft Project task as a focus event and keeps a per-date tally of simulated finish
 * dates for reporting.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using System;
using System.Collections.Generic;

namespace TalteRo.RiskAssessments
{
    public class KeyEventActivity : RiskAssessmentActivityBase
    {
        public DateTime? Deadline { get; }
        public DateTime? BaselineFinish { get; }
        public string Name { get; }
        /// <summary>
        /// Maps each finish date to its hit count; KeyEventSRAResult orders it by date and divides
        /// each count by the iterations run.
        /// </summary>
        public Dictionary<DateTime, int> DatesHit { get; }

        public KeyEventActivity(Task t, int uniqueID) : base(t, uniqueID)
        {
            DatesHit = new Dictionary<DateTime, int>();

            Name = t.Name;

            // Deadline and BaselineFinish stay null unless the task holds a date in that field.
            if (MSPTaskExtensions.HasDate(t, PjField.pjTaskDeadline))
            {
                Deadline = t.Deadline;
            }

            if (MSPTaskExtensions.HasDate(t, PjField.pjTaskBaselineFinish))
            {
                BaselineFinish = t.BaselineFinish;
            }
        }

        public override string ToString()
        {
            return $"{UniqueID} - {Name}";
        }
    }
}
