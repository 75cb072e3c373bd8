/*
 * Traces a layered dependency path to a focus task in a Microsoft Project schedule and reports on
 * it. RunPathAnalysis always builds a primary path and, when settings allow, a secondary and then
 * a tertiary near path, each built from the one before, and concatenates their tasks into
 * TracePathTasks. GetAnalysisMessage and RunDragAnalysis work only on the primary path's tasks, so
 * RunPathAnalysis must run first. Drag is measured by zeroing each task's remaining duration,
 * recalculating, reading the focus task's finish and undoing the change.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.MultiProject;
using Prism.Ioc;
using CyraVik.Common.Logging;
using System;
using System.Collections.Generic;
using System.Linq;
namespace TalteRo.DependencyAnalysis
{
    public class TracePath : TracePathBase, IFocusPointTaskPath
    {
        private bool _dragHasBeenAnalyzed;
        public IFocusPointTaskPath TracePrimaryPath { get; private set; }
        public IFocusPointNearPath TraceSecondaryPath { get; private set; }
        public IFocusPointNearPath TraceTertiaryPath { get; private set; }
        /// <summary>
        /// Only RunDragAnalysis sets this, to true, after it has processed every primary-path task;
        /// nothing shown resets it.
        /// </summary>
        public bool DragHasBeenAnalyzed
        {
            get => _dragHasBeenAnalyzed;
            set { SetProperty(ref _dragHasBeenAnalyzed, value); }
        }
        public TracePath(ISSILogger logger, ITraceToolsSettings settings, IMSPIntegratedProjectHelper integratedProjectHelper)
        {
            _logger = logger;
            _settings = settings;
            _integratedProjHelper = integratedProjectHelper;
        }
        public void RunPathAnalysis()
        {
            // With no focus task the method returns early, and the tasks from any earlier run stay
            // in place.
            if (PathFocusTask == null) { return; }
            // Cleared so that repeated runs do not pile up tasks; each run also builds new path
            // objects.
            TracePathTasks.Clear();
            SetupPrimaryPath();
            TracePrimaryPath.RunPathAnalysis();
            TracePathTasks.AddRange(TracePrimaryPath.TracePathTasks);
            if (_settings.SecondaryPathSettings.GetPath)
            {
                SetupSecondaryPath();
                TraceSecondaryPath.RunPathAnalysis();
                TracePathTasks.AddRange(TraceSecondaryPath.TracePathTasks);
                // The tertiary check is nested because the tertiary NearPath is built from the
                // secondary path, so it can only run when secondary tracing is enabled.
                if (_settings.TertiaryPathSettings.GetPath)
                {
                    SetupTertiaryPath();
                    TraceTertiaryPath.RunPathAnalysis();
                    TracePathTasks.AddRange(TraceTertiaryPath.TracePathTasks);
                }
            }
        }
        private void SetupPrimaryPath()
        {
			TracePrimaryPath = new PrimaryPath(_logger, _settings, _integratedProjHelper);
			TracePrimaryPath.PathFocusTask = PathFocusTask;
            // GetAllDependencies takes priority and turns the primary trace into an All trace.
            if (_settings.GetAllDependencies) { TracePrimaryPath.PathType = TracePathType.All; }
            else { TracePrimaryPath.PathType = TracePathType.Primary; }
            TracePrimaryPath.SlackToleranceValue = _settings.PathSlackToleranceValue;
        }
        private void SetupSecondaryPath()
        {
			// The near path receives the previous path rather than a logger, and its slack
			// tolerance comes from the additional-tolerance setting instead of
			// PathSlackToleranceValue.
			TraceSecondaryPath = new NearPath(TracePrimaryPath, _settings, _integratedProjHelper);
			TraceSecondaryPath.PathType = TracePathType.Secondary;
            TraceSecondaryPath.PathFocusTask = PathFocusTask;
            TraceSecondaryPath.PathOption = _settings.SecondaryPathSettings.PathOption;
            TraceSecondaryPath.SlackToleranceValue = _settings.SecondaryPathSettings.AdditionalSlackToleranceValue;
        }
        private void SetupTertiaryPath()
        {
			TraceTertiaryPath = new NearPath(TraceSecondaryPath, _settings, _integratedProjHelper);
			TraceTertiaryPath.PathType = TracePathType.Tertiary;
            TraceTertiaryPath.PathFocusTask = PathFocusTask;
            TraceTertiaryPath.PathOption = _settings.TertiaryPathSettings.PathOption;
            TraceTertiaryPath.SlackToleranceValue = _settings.TertiaryPathSettings.AdditionalSlackToleranceValue;
        }
        public string GetAnalysisMessage()
        {
			string result = string.Empty;
			if (TracePrimaryPath != null && TracePrimaryPath.TracePathTasks.Any())
			{
				if (_settings.IgnoreConstraints || _settings.PathSlackToleranceValue > 0 || _settings.GetAllDependencies)
				{
					result += "NOTE - Based on the settings selected, the path generated may not constitute a compliant driving path as defined by the Planning and Scheduling Excellence Guide (PASEG)." +
						Environment.NewLine + Environment.NewLine;
				}

				// Project durations are in minutes, and one work day is counted as 480 minutes, so
				// a remaining duration of 2400 gives 5 days.
				double durationInDays = TracePrimaryPath.TracePathTasks.Sum(tpt => tpt.Task.RemainingDuration) / 480.0;
				DateTime start = TracePrimaryPath.TracePathTasks.Min(tpt => tpt.Task.Start);
				DateTime finish = TracePrimaryPath.TracePathTasks.Max(tpt => tpt.Task.Finish);
				Application app = PathFocusTask.GetApplication();

				// DateDifference returns working minutes from the earliest start to the latest
				// finish on the project calendar, converted to days in the same way.
				double endToEndDuration = (int)app.DateDifference(start, finish,
					app.ActiveProject.Calendar) / 480.0;

				// Duration density is the summed task days per calendar-span day; for example, 10
				// task days over a 5-day span gives 2.0.
				double tasksPerDay = Math.Round(durationInDays / endToEndDuration, 1);

				result += $"The driving path to {PathFocusTask.Name} has an end-to-end duration of {endToEndDuration} work days.{Environment.NewLine}" +
					$"During this period, the sum of task duration is {durationInDays} work days, " +
					$"giving this driving path a 'Duration Density' of {tasksPerDay} work days." +
					$"{Environment.NewLine}{Environment.NewLine}Contoso Analysis: {tasksPerDay} task days must be performed each day of the driving path's period of performance. " +
					$"The higher this number, the greater the potential schedule risk to complete {PathFocusTask.Name} " +
					$"by {PathFocusTask.Finish}.";

				// Remaining work is also stored in minutes, so 1200 minutes gives 20 hours.
				double hoursOfWork = TracePrimaryPath.TracePathTasks.Sum(tpt => (int)tpt.Task.RemainingWork) / 60.0;
				double averageHoursPerDay = Math.Round(hoursOfWork / endToEndDuration, 1);

				// The labor sentence is added only when the path carries assigned work.
				if (hoursOfWork > 0)
				{
					result += $" Additionally, an average of {averageHoursPerDay} " +
					$"labor hours per day is required to be performed to accomplish the tasks on this path ({hoursOfWork} total hours).";
				}
			}

			return result;
        }
        public void RunDragAnalysis()
        {
            // This reads TracePrimaryPath without a null check, so RunPathAnalysis must have run
            // first; drag is computed only for predecessor traces.
            if (_settings.TracePathOption == PathDirection.Predecessors
                && TracePrimaryPath.TracePathTasks.Any())
            {
                var progressManager = ContainerLocator.Container.Resolve<CyraVik.Common.ProgressIndication.IProgressKeeper>();
                progressManager.Max = TracePrimaryPath.TracePathTasks.Count();
                progressManager.Value = 0;
                progressManager.Message = "Performing Drag Analysis...";

                // The original finish is captured once, before any change, and every run is
                // compared against it.
                DateTime projectFinishDate = TracePrimaryPath.PathFocusTask.Finish;
                var app = TracePrimaryPath.PathFocusTask.GetApplication();
                foreach (var path in TracePrimaryPath.TracePathTasks)
                {
                    if (path.Task.ExternalTask == false)
                    {
                        // Each change is wrapped in its own undo transaction, so the single Undo
                        // below reverts both the zeroed duration and the recalculation before the
                        // next task is tried.
                        app.OpenUndoTransaction("Changed Duration");
                        path.Task.RemainingDuration = 0;
                        app.CalculateProject();

                        DateTime updatedEndDate = TracePrimaryPath.PathFocusTask.Finish;
                        // Drag is the working time, in minutes, that the focus task's finish moves
                        // earlier; a move of two 480-minute days gives 960.
                        int dragTime = app.DateDifference(updatedEndDate, projectFinishDate,
                            TracePrimaryPath.PathFocusTask.TaskCalendar());

                        path.DragMinutes = dragTime;
                        app.CloseUndoTransaction();
                        app.Undo();
                        progressManager.IncrementProgressValue(1);
                    }
                    else
                    {
                        // External tasks are left unchanged and given no drag, and the progress
                        // counter is not advanced for them.
                        path.DragMinutes = 0;
                    }
                }

                DragHasBeenAnalyzed = true;
            }
        }
		public override string ToString()
		{
			// Returns the focus task's name, or an empty string when no focus task is set.
			if (PathFocusTask != null)
			{
				return PathFocusTask.Name;
			}

			return string.Empty;
		}
	}
}
