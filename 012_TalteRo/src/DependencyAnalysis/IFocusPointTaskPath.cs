/*
 * A path traced from one focus task, with its type, its slack tolerance and its end-to-end
 * duration; RunPathAnalysis and ShowPath act on it.
 */
using Microsoft.Office.Interop.MSProject;
using System.Collections.Generic;

namespace TalteRo.DependencyAnalysis
{
    public interface IFocusPointTaskPath
    {
        Task PathFocusTask { get; set; }
        List<TracePathTask> TracePathTasks { get; }
        TracePathType PathType { get; set; }

        double SlackToleranceValue { get; set; }

        double EndToEndDuration { get; }
        void RunPathAnalysis();
        void ShowPath();
    }
}
