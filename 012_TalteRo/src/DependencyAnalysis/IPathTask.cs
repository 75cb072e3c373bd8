/*
 * Wraps one interop Task on a path with its trace log, its IDs and dates, an integer duration and
 * the project name as text.
 */
using Microsoft.Office.Interop.MSProject;
using System;

namespace TalteRo.DependencyAnalysis
{
    public interface IPathTask : IDisposable
    {
        Task PathTask { get; set; }

        string TraceLog { get; set; }

        int UniqueID { get; set; }
        DateTime Start { get; set; }
        DateTime Finish { get; set; }
        int Duration { get; set; }
        string Project { get; set; }
    }
}
