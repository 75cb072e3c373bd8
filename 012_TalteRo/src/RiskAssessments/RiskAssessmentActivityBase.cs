/*
 * Captures a project task, its unique ID and its scheduled finish at construction, so
 * OriginalFinish keeps the value read then even if the task's schedule later changes.
 */
using Microsoft.Office.Interop.MSProject;
using System;

namespace TalteRo.RiskAssessments
{
    public abstract class RiskAssessmentActivityBase
    {
        public Task MSPTask { get; }
        public int UniqueID { get; }
        public DateTime OriginalFinish { get; }

        public RiskAssessmentActivityBase(Task t, int uniqueID)
        {
            MSPTask = t;
            UniqueID = uniqueID;
            OriginalFinish = t.ScheduledFinish;
        }
    }
}
