/*
 * A named, disposable list of path tasks, flagged when negative driving slack is present.
 */
using System;
using System.Collections.Generic;

namespace TalteRo.DependencyAnalysis
{
    public interface IDependencyPath<TTask> : IDisposable
        where TTask : IPathTask
    {
        List<TTask> PathTasks { get; }
        string Name { get; set; }

        bool HasNegativeDrivingSlack { get; set; }
    }
}
