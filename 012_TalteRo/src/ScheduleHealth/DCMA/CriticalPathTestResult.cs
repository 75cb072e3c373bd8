using Microsoft.Office.Interop.MSProject;
using Newtonsoft.Json;
using System;

namespace TalteRo.ScheduleHealth.DCMA
{
    public partial class CriticalPathTestResult
    {
        public bool HasError { get; set; }
        public string CriticalPathErrorMessage { get; set; }

        public bool Passed { get; internal set; }
       
        public DependencyAnalysis.TracePath Path { get; set; }
        public DateTime CriticalPathStartDate { get; internal set; }
        public DateTime CriticalPathOriginalEndDate { get; internal set; }
        public double AddedMinutes { get; internal set; }
        public DateTime CriticalPathOffsetEndDate { get; internal set; }
        public double OffsetMinutes { get; internal set; }

        public CriticalPathTestResult()
        {
           
        }

        /// <summary>
        /// Passes only when both end tasks are known and distinct, minutes were added, and the
        /// offset equals the added minutes exactly.
        /// </summary>
        private bool GetPassed()
        {
            if (EarliestTaskInfo == null || LatestTaskInfo == null)
            {
                //not sure how to calcuate
                return false;
            }


            if (EarliestTaskInfo.UniqueID == LatestTaskInfo.UniqueID)
            {
                //only test has end of project - don't know whats going on  - fail
                return false;
            }


            // With zero added minutes, offset and added would match trivially, so zero is treated
            // as a fail.
            if (AddedMinutes == 0)
            {
                //nothing to test
                return false;
            }




            // Exact double equality; any rounding difference between the two values counts as a
            // fail.
            if (OffsetMinutes == AddedMinutes)
            {
                // offset of an added LOE at the end of the path does not modfy total project duration
                return true;
            }

            return false;


        }

    }

}
