/*
 * Defines the result types of a trace analysis run. TraceAnalysisResult carries the attempt
 * outcome, a message and the trace paths found. TracePathDependency pairs one task dependency with
 * the task its path is focused on and a driving slack in whole minutes.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using System.Collections.Generic;
using CyraVik.Common.Globalization;
using CyraVik.Common.TextServices;
using Prism.Mvvm;
using CyraVik.Common.FileServices;

namespace TalteRo.DependencyAnalysis
{
    public class TraceAnalysisResult : BindableBase
    {
        private TraceAnalysisAttemptResult _attemptResult;
        
        /// <summary>
        /// Only this property raises a change notification; Message and TracePaths are plain
        /// auto-properties, so a bound view sees their changes only when AttemptResult is set
        /// afterwards.
        /// </summary>
        public TraceAnalysisAttemptResult AttemptResult
        {
            get { return _attemptResult; }
            set { SetProperty(ref _attemptResult, value); }
        }

        public string Message { get; set; }

        public List<TracePath> TracePaths { get; set; } = new List<TracePath>();    
    }


    public class TracePathDependency
    {
        public TaskDependency TaskDependency { get; set; }

        public Task PathFocusTask { get; set; }

        public int DrivingSlackMinutes { get; set; }

        public override string ToString()
        {
            // TaskDependency and both of its ends must be set before this is called, since all
            // three are dereferenced without checks.
            return $"{TaskDependency.From.Name} - TO - {TaskDependency.To.Name}";
        }
    }


}
