/*
 * Holds trace tool settings: display, slack tolerances, filters, near path settings, trace
 * direction and the log fields, which ReloadLogFields refreshes.
 */
using System;
using System.Collections.ObjectModel;
using CyraVik.Common.Events;

namespace TalteRo.DependencyAnalysis
{
    public interface ITraceToolsSettings : IDisposable, IHasEvents
    {
        TracePathDisplayOption DisplayOption { get; set; }

        bool IsLoggingDrivingSlack { get; }
        bool IsTraceLogFieldTextField { get; }

        double PathSlackToleranceValue { get; set; }
        /// <summary>
        /// These are observable collections, so bound lists see tolerance values as they are added
        /// or removed.
        /// </summary>
        ObservableCollection<double> DrivingSlackToleranceValues  { get; set; }
        ObservableCollection<double> NearPathSlackToleranceValues { get; set; }

        bool ExcludeCompletedTasks { get; set; }

        bool GetAllDependencies { get; set; }

        NearDrivingPathSettings SecondaryPathSettings { get; set; }

        NearDrivingPathSettings TertiaryPathSettings { get; set; }

        bool IgnoreConstraints { get; set; }

        bool SeparateParallelPaths { get; set; }

        /// <summary>
        /// PathDirection resolves to TalteRo.DependencyAnalysis.PathDirection, Predecessors or
        /// Successors, since the DirectionalPath namespace is not imported.
        /// </summary>
        PathDirection TracePathOption { get; set; }

        int LastRanTaskUID { get; set; }

        bool HasUsedTraceTools { get; set; }

        bool ClearPriorLogs { get; set; }

        /// <summary>
        /// Both log fields are IMSPField objects rather than PjField values.
        /// </summary>
        MSProjectUtilities.Fields.IMSPField TraceLogField { get; set; }

        MSProjectUtilities.Fields.IMSPField DrivingSlackLogField { get; set; }

        void ReloadLogFields();
    }
}
