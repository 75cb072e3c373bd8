using Exception = System.Exception;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.MultiProject;
using Prism.Mvvm;
using CyraVik.Common.Logging;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;

namespace TalteRo.DependencyAnalysis
{
    public abstract partial class TracePathBase : BindableBase
    {
        protected TraceToolsService _traceToolsService = new TraceToolsService();
        protected int _pathCount = 1;

        protected ISSILogger _logger;

        public List<TracePathTask> TracePathTasks { get; set; } = new List<TracePathTask>();

        /// <summary>
        /// The slack tolerance value (typically 0.0 or specified by user) to be used when building paths
        /// </summary>
        public double SlackToleranceValue { get; set; }

        /// <summary>
        /// The task which the trace tasks and tools are basing themselves on
        /// </summary>
        public Task PathFocusTask { get; set; }

        public TracePathType PathType { get; set; }

        public double EndToEndDuration => GetEndToEndDuration();

        protected ITraceToolsSettings _settings;

        /// <summary>
        /// The path's originally determined driving slack numerical value
        /// </summary>
        protected int _currentDrivingSlackLogVal;

        /// <summary>
        /// Sets the path tasks in the object model for viewing and sets the Gantt view for a summarized path or an expanded path.
        /// </summary>
        public void ShowPath()
        {
            var sw = Stopwatch.StartNew();

            if (TracePathTasks.Any() && PathFocusTask != null)
            {
                try
                {
                    var app = PathFocusTask.GetApplication();
                    var proj = app.ActiveProject;

                    // The filter gets true whenever summaries are displayed or more than one path
                    // is shown; the expanded single-path view gets false.
                    if (_settings.DisplayOption == TracePathDisplayOption.Summaries || _settings.SeparateParallelPaths || _settings.SecondaryPathSettings.GetPath || _settings.TertiaryPathSettings.GetPath)
                    {
                        MSPViewUtilities.FilterForTaskList(TracePathTasks.Select(tpt => tpt.Task), true, _integratedProjHelper);
                    }
                    else
                    {
                        MSPViewUtilities.FilterForTaskList(TracePathTasks.Select(tpt => tpt.Task), false, _integratedProjHelper);
                    }

                    SetLogFields();

                    try
                    {
                        // Failure to apply the "Active" autofilter is ignored so that the rest of
                        // the view setup still runs.
                        app.SetAutoFilter("Active", PjAutoFilterType.pjAutoFilterFlagYes);
                    }
                    catch (Exception) { }

                    // The path group is only built and applied when separate, secondary or
                    // tertiary paths exist. A single primary path is shown ungrouped.
                    if (_settings.SeparateParallelPaths || _settings.SecondaryPathSettings.GetPath || _settings.TertiaryPathSettings.GetPath)
                    {
                        var showSummaries = _settings.DisplayOption == TracePathDisplayOption.Summaries ? true : false;

                        //Build the TraceTools group (separate paths)
                        _traceToolsService.BuildGroup(proj, _settings.TraceLogField.Name, _settings.SeparateParallelPaths, showSummaries);

                        //Apply the group to display parallel paths separately
                        app.GroupApply("SSI Path Analysis");
                    }

                    if (_settings.DisplayOption == TracePathDisplayOption.Summaries || _settings.SeparateParallelPaths || _settings.SecondaryPathSettings.GetPath || _settings.TertiaryPathSettings.GetPath)
                    {
                        app.OptionsViewEx(DisplaySummaryTasks: _settings.SeparateParallelPaths);
                        // Sorting by finish, then start, then ID puts the path in schedule order.
                        // Ties on finish with the focus task are ordered by the direction from
                        // GetIDAscending.
                        app.Sort("Finish", true, "Start", true, "Id", GetIDAscending(), false);
                    }
                    else
                    {
                        // The expanded single-path view keeps plain ID order.
                        app.Sort("ID", true);
                        app.OptionsViewEx(DisplaySummaryTasks: true);
                    }

                    // The focus task is selected last, after filtering, grouping and sorting, so
                    // the selection lands on its final row.
                    PathFocusTask.Select(_integratedProjHelper);
                }
                catch (Exception ex)
                {
                    // Any failure during display setup is only logged. The view can be left partly
                    // filtered or grouped.
                    _logger.Log(ex.Message);
                    _logger.Log(ex.StackTrace);
                }

            }

            sw.Stop();
        }

        protected void OrderParallelPaths()
        {
            // Groups are ordered by size, so the path with the most tasks comes first.
            var tempPath = TracePathTasks.GroupBy(item => item.TraceLog).OrderByDescending(group => group.Count());
            var groupedTraceLogs = TracePathTasks.Select(tpt => tpt.TraceLog).Distinct().ToList();
            // The existing labels are sorted by their trailing number, so the largest group
            // receives the lowest-numbered label. For example, if "Primary 1" has 3 tasks and
            // "Primary 2" has 5, the 5-task group is relabelled "Primary 1". A label without
            // trailing digits sorts as 0 and so comes first.
            groupedTraceLogs = groupedTraceLogs.OrderBy(s => ExtractNumberAtEnd(s)).ToList();

            var i = 0;

            // The number of groups equals the number of distinct labels, so i stays within
            // groupedTraceLogs.
            foreach (var group in tempPath)
            {
                foreach (var item in group)
                {
                    item.TraceLog = groupedTraceLogs[i];
                }
                i += 1;
            }
        }

        private static int ExtractNumberAtEnd(string input)
        {
            // Only digits at the very end of the string count, so a label like "Path 2a" yields 0.
            var match = System.Text.RegularExpressions.Regex.Match(input, @"\d+$"); // Match number at the end
            if (match.Success)
            {
                return int.Parse(match.Value); // Convert the extracted number to an integer
            }
            return 0; // Default value if no number is found at the end
        }

        /// <summary>
        /// Determines if the ID field should be sorted in ascending order (if any path task that finishes together with the path focus task
        /// has a lower ID than the path focus task) or not.
        /// </summary>
        /// <returns></returns>
        private bool GetIDAscending()
        {
            // When several path tasks finish together with the focus task, the ID sort direction
            // decides whether the focus task shows first or last among them. Ascending order is
            // used only when one of them has a lower ID than the focus task.
            var idAscending = false;

            //if any path task finishes together with the path focus task
            if (TracePathTasks.Any(tpt => tpt.Task.Finish == PathFocusTask.Finish))
            {
                //if any of those path tasks has an ID less than the path focus task's ID
                idAscending = TracePathTasks.Where(tpt => tpt.Task.Finish == PathFocusTask.Finish).Select(tpt => tpt.Task.ID).Any(id => id < PathFocusTask.ID);
            }

            return idAscending;
        }

        protected List<TracePathDependency> GetTracePathDependenciesList(List<TaskDependency> tDeps)
        {
            var tempTpdList = new List<TracePathDependency>();

            foreach (var tDep in tDeps)
            {
                // Each dependency's own driving slack is taken once here and reused when the
                // path's slack is accumulated.
                var tpd = new TracePathDependency { TaskDependency = tDep, PathFocusTask = PathFocusTask, DrivingSlackMinutes = MSPDependencyUtilities.GetDrivingSlack(tDep) };
                tempTpdList.Add(tpd);
            }

            return tempTpdList;
        }

        protected List<TracePathTask> GetTracePathTasks(List<TracePathDependency> tpds, TracePathTask tpt)
        {
            var tempTpts = new List<TracePathTask>();

            // A null list gives an empty result rather than an exception.
            if (tpds == null)
            {
                return tempTpts;
            }

            foreach (var tpd in tpds)
            {
                var t = GetTaskDependencyTask(tpd);

                // Links whose task cannot be resolved are dropped from the path.
                if (t != null)
                {
                    // Slack to the focus task accumulates along the chain: the parent's slack plus
                    // this link's slack. For example, 120 + 60 gives 180 minutes.
                    var currentDrivingSlackVal = GetPathCurrentDrivingSlack(tpt, tpd);

                    var tempTpt = new TracePathTask { Task = t, PathFocusTask = PathFocusTask, DrivingSlackMinutesToFocusTask = currentDrivingSlackVal, PathDependency = tpd };

                    tempTpts.Add(tempTpt);
                }
            }

            return tempTpts;
        }

        private int GetVerifiedDrivingSlack(TracePathTask tpt)
        {
            if (tpt == null)
            {
                return 0;
            }

            var slack = tpt.DrivingSlackMinutesToFocusTask;

            var dateBeforeTest = tpt.PathFocusTask.Start;

            var app = tpt.Task.GetApplication();
            // The probe edits the live schedule, so it runs inside an undo transaction and is
            // reverted by the Undo that follows. The caller's schedule is left as it was.
            app.OpenUndoTransaction("Verify Driving Slack");

            // This lengthens the task by one minute less than its stored slack. If the focus
            // task's start does not move, the stored slack is kept and no search is run.
            TestDrivingSlack(tpt, tpt.DrivingSlackMinutesToFocusTask - 1, true);

            var dateAfterTest = tpt.PathFocusTask.Start;

            app.CloseUndoTransaction();
            app.Undo();

            if (dateBeforeTest != dateAfterTest)
            {
                var i = 0;
                var valueFound = true;
                // This is the coarse step of the search: one working day in minutes. For example,
                // 8 hours per day gives 480, so the first probes move in 480-minute jumps.
                var mpd = (int)tpt.Task.TaskCalendar().HoursPerDay(tpt.Task) * 60;
                var newDate = DateTime.MinValue;

                do
                {
                    // Each probe adds the step to i, applies it, reads the focus start and undoes
                    // it. i is therefore the total offset tested so far.
                    newDate = GetNewStartFromDrivingSlack(tpt, app, ref i, mpd);

                    if (dateBeforeTest >= newDate)
                    {
                        valueFound = IsDateStillDrivenByDrivingSlackValue(tpt, dateBeforeTest, newDate, i);

                        if (valueFound)
                        {
                            // This steps back one coarse jump so the 60-minute pass starts below
                            // the point where the date stopped being driven. For example, stopping
                            // at i = 960 with steps of 480 restarts the 60-minute pass from 480.
                            i = i - mpd;
                            mpd = 60; //after stopping at lower number, need to readjust back down in case mpd is 1
                            do
                            {
                                newDate = GetNewStartFromDrivingSlack(tpt, app, ref i, mpd);

                                if (dateBeforeTest >= newDate)
                                {
                                    valueFound = IsDateStillDrivenByDrivingSlackValue(tpt, dateBeforeTest, newDate, i);

                                    if (valueFound)
                                    {
                                        // This steps back one hour again before the final 1-minute
                                        // pass, so the exact tipping minute is found between i and
                                        // i + 60.
                                        i = i - mpd;
                                        mpd = 1;
                                        do
                                        {
                                            newDate = GetNewStartFromDrivingSlack(tpt, app, ref i, mpd);

                                            if (dateBeforeTest == newDate)
                                            {
                                                valueFound = false;
                                                // The first offset that leaves the focus start
                                                // unchanged fixes the slack as the stored slack
                                                // minus that offset.
                                                slack = tpt.DrivingSlackMinutesToFocusTask - i;
                                            }
                                        }
                                        while (valueFound);
                                    }
                                    else
                                    {
                                        slack = tpt.DrivingSlackMinutesToFocusTask - i;
                                    }
                                }
                            }
                            while (valueFound);
                        }
                        else
                        {
                            slack = tpt.DrivingSlackMinutesToFocusTask - i;
                        }
                    }
                }
                while (valueFound);
            }

            return slack;
        }

        /// <summary>
        /// The offset i is passed by ref so that each nested search pass continues from where the
        /// previous probe left it.
        /// </summary>
        private DateTime GetNewStartFromDrivingSlack(TracePathTask tpt, Application prjApp, ref int i, int incrementor)
        {
            i += incrementor;

            prjApp.OpenUndoTransaction("Verify Driving Slack");

            var newDate = TestDrivingSlack(tpt, i);

            prjApp.CloseUndoTransaction();
            prjApp.Undo();

            return newDate;
        }

        /// <summary>
        /// When the probe date equals the original start, the offset one minute lower is also
        /// tested. If that lower offset pushes the focus start later, the current offset is the
        /// boundary and the search stops.
        /// </summary>
        private bool IsDateStillDrivenByDrivingSlackValue(TracePathTask tpt, DateTime focusTaskOriginalStart, DateTime focusTaskNewStart, int i)
        {
            var valueFound = true;

            var app = tpt.Task.GetApplication();

            //if dates are the same, check that decreasing dur by 1 changes the date so that we know the number is still driving
            //and needs to be processed further
            if (focusTaskOriginalStart == focusTaskNewStart)
            {
                app.OpenUndoTransaction("Verify Driving Slack");
                // This call changes the schedule. It stays inside the undo transaction opened
                // above and is undone below.
                var newDateDecrByOne = TestDrivingSlack(tpt, i - 1);

                if (focusTaskOriginalStart < newDateDecrByOne)
                {
                    valueFound = false; //exits the while loop when current test dur is found
                }

                app.CloseUndoTransaction();
                app.Undo();
            }

            return valueFound;
        }

        /// <summary>
        /// The task is changed in place and the project is recalculated. Callers must wrap this in
        /// an undo transaction and undo it afterwards, or the change stays in the plan.
        /// </summary>
        private DateTime TestDrivingSlack(TracePathTask tpt, int addOrSubtractValue, bool add = false)
        {
            var app = tpt.Task.GetApplication();

            //if constrained on start date, test by either increasing or decreasing remaining duration
            if (tpt.PathDependency.TaskDependency.DateDriver() == StartOrFinish.Start)
            {
                if (add)
                {
                    tpt.Task.RemainingDuration += addOrSubtractValue;
                }
                else
                {
                    // The task's slack is first added back to the remaining duration, and only
                    // then is the offset subtracted. Each test is therefore measured from the same
                    // baseline, whatever offset is passed.
                    tpt.Task.RemainingDuration += tpt.DrivingSlackMinutesToFocusTask;

                    if (tpt.Task.RemainingDuration >= addOrSubtractValue)
                    {
                        // The duration is only reduced when it stays at or above zero; otherwise
                        // it falls to the branch below.
                        tpt.Task.RemainingDuration -= addOrSubtractValue;
                    }
                    else
                    {
                        //set to 0 minutes instead of exceeding resultant duration to be negative
                        //so that we accurately store the minimum driving slack and/or duration required to stay driving the date
                        tpt.Task.RemainingDuration = 0;
                    }
                }
            }

            //if constrained on finish date, test by either increasing or decreasing the constraint date
            if (tpt.PathDependency.TaskDependency.DateDriver() == StartOrFinish.Finish)
            {
                tpt.Task.ConstraintDate = tpt.Task.ConstraintDate; //needed to activate Finish No Later Than constraint date

                // The new constraint date is measured from the task's current start, using the
                // task's own calendar, so non-working time is skipped.
                var constraintDate = tpt.Task.Start;

                DateTime newConstraintDate;

                if (add)
                {
                    newConstraintDate = app.DateAdd(constraintDate, addOrSubtractValue, tpt.Task.TaskCalendar());
                }
                else
                {
                    newConstraintDate = app.DateSubtract(constraintDate, addOrSubtractValue, tpt.Task.TaskCalendar());
                }

                tpt.Task.ConstraintDate = newConstraintDate;
            }

            // A recalculation is needed before reading the focus task's start, or the date would
            // still reflect the old schedule.
            app.CalculateProject();
            return tpt.PathFocusTask.Start;
        }

        protected int GetPathCurrentDrivingSlack(TracePathTask tpt, TracePathDependency tpd)
        {
            return tpt.DrivingSlackMinutesToFocusTask + tpd.DrivingSlackMinutes;
        }

        protected Task GetTaskDependencyTask(TracePathDependency tpd)
        {
            if (tpd == null)
            {
                return null;
            }
            var tDep = tpd.TaskDependency;

            return GetTaskDependencyTask(tDep);
        }

        protected Task GetTaskDependencyTask(TaskDependency tDep)
        {
            if (tDep == null)
            {
                return null;
            }

            Task t;

            //if path option is driving predecessors (true)
            if (_settings.TracePathOption == PathDirection.Predecessors)
            {
                //if it's an external dependency
                if (tDep.From.ExternalTask == true)
                {
                    //if external dependency path option is individual-only mode off
                    if (_integratedProjHelper.MSPSubProjects.Any())
                    {
                        //get it's corresponding source task so that
                        //the filter will be able to incude and select it
                        t = _integratedProjHelper.GetExternalDependencySourceTask(tDep, true);
                    }
                    //if external dependency path option is individual-only mode on
                    else
                    {
                        //make the trace tasks' depth increase end with
                        //the external task which is the dependency from-task
                        t = tDep.From;
                    }
                }
                else
                {
                    t = tDep.From;
                }
            }
            else //if path option is driving successors
            {
                if (tDep.To.ExternalTask == true)
                {
                    if (_integratedProjHelper.MSPSubProjects.Any())
                    {
                        t = _integratedProjHelper.GetExternalDependencySourceTask(tDep, false);
                    }
                    else
                    {
                        t = tDep.To;
                    }
                }
                else
                {
                    t = tDep.To;
                }
            }

            return t;
        }

        protected void SetTraceLog(TracePathTask tpt, TracePathType pathType)
        {
            if (_settings.TraceLogField != null)
            {
                //if user only selected text to show in log field (not numerical values)
                if (_settings.TraceLogField.DataType == MSPFieldDataType.Text)
                {
                    if (_settings.SeparateParallelPaths)
                    {
                        var mySpace = string.Empty;

                        switch (pathType)
                        {
                            case TracePathType.Primary:
                                // The padding makes every label the same width before its number:
                                // "Primary" plus three spaces, "Secondary" plus one, and
                                // "Tertiary" plus two all reach 10 characters. Text sorting and
                                // grouping on this field then order labels by path number within
                                // each type.
                                mySpace = "  ";
                                break;
                            case TracePathType.Secondary:
                                mySpace = "";
                                break;
                            case TracePathType.Tertiary:
                                mySpace = " ";
                                break;
                            default:
                                break;
                        }

                        // _pathCount is read here as it stands, so it must be set for the current
                        // path before this is called.
                        tpt.TraceLog = $"{pathType} {mySpace}{_pathCount}";
                    }
                    else
                    {
                        tpt.TraceLog = $"{pathType}";
                    }
                }
                else
                {
                    tpt.TraceLog = "Yes"; //should never reach here
                }
            }
        }

        /// <summary>
        /// Gets the original task's UID or SubprojectTaskUniqueID depending upon whether or not the original task
        /// is an external task or an external predecessor or successor and depending upon the plan option,
        /// so that the UID that is returned and set to the log field properly maps back to the original task.
        /// </summary>
        /// <param name="t"></param>
        protected int GetUID(Task t)
        {
            if (t != null)
            {
                if (_integratedProjHelper != null)
                {
                    // With subprojects loaded, the UID comes from the helper so that it maps back
                    // to the task in its own project. A null task gives 0.
                    if (_integratedProjHelper.MSPSubProjects.Any())
                    {
                        //getTaskUID returns the correct value of SubprojectTaskUniqueID if dependency is external and the lower level project is opened
                        return _integratedProjHelper.GetTaskUID(t);
                    }
                    else
                    {
                        return t.UniqueID;
                    }
                }
                else
                {
                    return t.UniqueID;
                }
            }

            return 0;
        }

        public void SetLogFields()
        {
            if (TracePathTasks == null)
            {
                return;
            }

            //logs first; assigning filters makes it so we can't reach tasks that are filtered out
            //and the object will be null
            foreach (var tpt in TracePathTasks)
            {
                //if user opts to fill a driving slack log field
                if (_settings.DrivingSlackLogField != null && _settings.DrivingSlackLogField.Name != "None")
                {
                    double days;
                    // Elapsed durations count every minute, so a day is 1440 minutes. For example,
                    // 2880 minutes of slack gives 2 days.
                    if (tpt.Task.IsDurationElapsed())
                    {
                        days = tpt.DrivingSlackMinutesToFocusTask / (1440d); //hardcoded to days
                    }
                    else
                    {
                        var project = tpt.Task.ProjectObject();
                        if (project == null)
                        {
                            // A task with no project object falls back to the active project's
                            // hours per day.
                            project = tpt.Task.GetApplication().ActiveProject;
                        }

                        // Working durations use the project's hours per day. For example, at 8
                        // hours a day, 960 minutes gives 2 days.
                        days = tpt.DrivingSlackMinutesToFocusTask / (project.HoursPerDay * 60);
                    }

                    try
                    {
                        // Failure to write a field only logs the task's UID; the rest of the tasks
                        // are still written.
                        tpt.Task.SetField2(_settings.DrivingSlackLogField.FieldConstant, days.ToString());
                    }
                    catch (Exception)
                    {
                        _logger.Log($"Driving Slack log could not be set for UID {GetUID(tpt.Task)}");
                    }
                }

                //if user opts to make a log at all
                if (_settings.TraceLogField != null)
                {
                    try
                    {
                        //the tasks would have already been set in the SetTraceLog method by now
                        tpt.Task.SetField2(_settings.TraceLogField.FieldConstant, tpt.TraceLog);
                    }
                    catch (Exception)
                    {
                        _logger.Log($"Trace log could not be set for UID {GetUID(tpt.Task)}");
                    }
                }
            }
        }

        private void ClearPriorLogs()
        {
            // Every task in the active project is cleared, not only tasks on the current path, so
            // labels from earlier traces do not linger.
            foreach (Task t in PathFocusTask.Application.ActiveProject.Tasks)
            {
                try
                {
                    t.SetField2(_settings.TraceLogField.FieldConstant, string.Empty);
                }
                catch (Exception)
                {
                    _logger.Log($"Trace log could not be cleared for UID {GetUID(t)}");
                }

                // The slack field is cleared only when one was chosen, that is, when it is set and
                // its name is not "None".
                if (_settings.DrivingSlackLogField != null && _settings.DrivingSlackLogField.Name != "None")
                {
                    try
                    {
                        t.SetField2(_settings.DrivingSlackLogField.FieldConstant, string.Empty);
                    }
                    catch (Exception)
                    {
                        _logger.Log($"Driving Slack log could not be cleared for UID {GetUID(t)}");
                    }
                }
            }
        }

        protected double ConvertSlackTolerance(TaskDependency tDep, double slackTolerance)
        {
            if (tDep == null)
            {
                return 0.0;
            }

            // The calendar comes from the task on the traced side of the link, chosen by the trace
            // direction.
            var t = GetTaskDependencyTask(tDep);

            // The tolerance is given in days and converted to working minutes with the task's own
            // calendar. For example, 0.5 days at 480 minutes per day gives 240 minutes.
            slackTolerance = slackTolerance * t.TaskCalendar().MinutesPerDay(t);

            return slackTolerance;
        }

        protected double ConvertSlackTolerance(Task t, double slackTolerance)
        {
            if (t == null)
            {
                return 0.0;
            }

            slackTolerance = slackTolerance * t.TaskCalendar().MinutesPerDay(t);

            return slackTolerance;
        }

        protected double ConvertDrivingSlackMinutesToDays(TracePathDependency tpd)
        {
            if (tpd == null)
            {
                return 0.0;
            }
            var t = GetTaskDependencyTask(tpd);
            return ConvertMinutesToDays(tpd.DrivingSlackMinutes, t);
        }

        protected double ConvertDrivingSlackMinutesToDays(TracePathTask tpt)
        {
            if (tpt == null)
            {

                return 0.0;
            }

            var t = tpt.Task;
            return ConvertMinutesToDays(tpt.DrivingSlackMinutesToFocusTask, t);
        }

        private double ConvertMinutesToDays(int drivingSlackMinutes, Task t)
        {
            var cal = t.TaskCalendar();
            var tempMinutesPerDay = cal.MinutesPerDay(t);
            double days;

            // A task calendar can report zero minutes per day. In that case the calendar's default
            // minutes per day is used so the result is not a division by zero.
            if (tempMinutesPerDay > 0)
            {
                days = (double)drivingSlackMinutes / tempMinutesPerDay;
            }
            else
            {
                days = (double)drivingSlackMinutes / cal.MinutesPerDay(); //orginal driving slack with original calendar conversion
                                                                          //this prevents days from going to zero for elapsed driving slack that is 23-399 minutes
            }
            return days;
        }

        private double GetEndToEndDuration()
        {
            double dur = 0;

            if (TracePathTasks != null && TracePathTasks.Any())
            {
                // The path length is the working time from the earliest start to the latest
                // finish, measured on the focus task's project calendar, not a sum of durations.
                var sum = TracePathTasks.Sum(tpt => tpt.Task.RemainingDuration);

                var earliestTaskStart = TracePathTasks.Min(tpt => tpt.Task.Start);
                var latestTaskFinish = TracePathTasks.Max(tpt => tpt.Task.Finish);

                var app = PathFocusTask.GetApplication();

                dur = app.DateDifference(earliestTaskStart, latestTaskFinish, PathFocusTask.ProjectObject().Calendar);
            }

            return dur;
        }

        protected List<TaskDependency> GetPredecessorDependenciesFromTask(Task t)
        {
            //there are no external dependencies in the dependencies collection
            //as of 10/27/2022 as it was with MS Project 2019 being used in testing
            //this would prevent the need to have a Main Project Settings

            var tDeps = new List<TaskDependency>();

            tDeps = MSPTaskExtensions.PredecessorDependencies(t, _integratedProjHelper).ToList();

            // When completed tasks are excluded, links from tasks at 100% complete are dropped, so
            // the trace does not continue through finished work.
            if (_settings.ExcludeCompletedTasks == true)
            {
                tDeps = tDeps.Where(tDep => tDep.From.PercentComplete < 100).ToList();
            }

            return tDeps;
        }

        protected List<TaskDependency> GetSuccessorDependenciesFromTask(Task t)
        {
            var tDeps = new List<TaskDependency>();

            tDeps = t.SuccessorDependencies(_integratedProjHelper).ToList();

            if (_settings.ExcludeCompletedTasks == true)
            {
                // The same rule applies to successors: links to tasks at 100% complete are
                // dropped.
                tDeps = tDeps.Where(tDep => tDep.To.PercentComplete < 100).ToList();
            }

            return tDeps;
        }

        private int GetPathCurrentDrivingSlack2(TracePathTask tpt, TracePathDependency tpd)
        {
            var currentDrivingSlackVal = tpt.DrivingSlackMinutesToFocusTask; //avoid side effects

            var cal = tpt.Task.TaskCalendar();
            var dependencyTask = GetTaskDependencyTask(tpd);
            var taskDependencyCal = dependencyTask.TaskCalendar();

            var mpd = 0;
            var app = tpt.Task.GetApplication();

            if (cal != null && taskDependencyCal != null)
            {
                if (cal.Guid != taskDependencyCal.Guid && currentDrivingSlackVal > 0) //if calendars are different
                {
                    //if values are the same but the test focus task is in an opposite time calendar workday category,
                    //adding 1 minute would exceed the driving date and would make time become 12:00 am on the
                    //prior or next day

                    var originalDateValue = tpt.Task.Start;
                    var originalEndDateValue = tpt.Task.Finish;

                    var wouldBeDate = GetWouldBeDrivingDate(tpd);

                    DateTime wouldBeDatePlusMinutes, wouldBeDatePlusMinutesCorrected;

                    var flag = false;

                    mpd = taskDependencyCal.MinutesPerDay(dependencyTask); //we can create adjusted minutes

                    //to process the test of driving slack out by minutesperday until
                    //we hit constraint, then by one less than minutesperday and then
                    //by 1 to gain precise difference
                    var tempDrivingSlack = mpd;

                    wouldBeDatePlusMinutes = wouldBeDate;

                    do
                    {
                        wouldBeDate = wouldBeDatePlusMinutes;

                        //Project's DateAdd adds minutes and skips over untimed offset time instantly
                        wouldBeDatePlusMinutes = app.DateAdd(wouldBeDate, mpd, taskDependencyCal);

                        //this loop addresses startup problem in which the first wouldBeDate will process only causing an infinite loop
                        if (mpd == 1)
                        {
                            if (wouldBeDatePlusMinutes.Day != wouldBeDate.AddMinutes(1).Day) //if new wouldBeDate crosses day boundary
                            {
                                wouldBeDatePlusMinutes = app.DateSubtract(wouldBeDatePlusMinutes, 1, taskDependencyCal); //subtract 1 so we don't include the next day
                            }
                            else if (wouldBeDatePlusMinutes.Hour != wouldBeDatePlusMinutes.AddMinutes(1).Hour) // if crosses hour boundary
                            {
                                wouldBeDatePlusMinutes = app.DateSubtract(wouldBeDatePlusMinutes, 1, taskDependencyCal); //subtract 1 so we don't include the next day
                            }
                        }

                        wouldBeDatePlusMinutesCorrected = app.DateAdd(wouldBeDatePlusMinutes, 1, cal); //use original cal

                        //crossing day bounday assertion
                        if (wouldBeDatePlusMinutesCorrected.Day != wouldBeDatePlusMinutes.AddMinutes(1).Day) //if new wouldBeDate crosses day boundary
                        {
                            wouldBeDatePlusMinutesCorrected = app.DateSubtract(wouldBeDatePlusMinutes, 1, cal); //subtract 1 so we don't include the next day
                        }
                        else if (wouldBeDatePlusMinutesCorrected.Hour != wouldBeDatePlusMinutes.AddMinutes(1).Hour) // if crosses hour boundary
                        {
                            wouldBeDatePlusMinutes = app.DateSubtract(wouldBeDatePlusMinutes, 1, cal); //subtract 1 so we don't include the next day
                        }

                        var workingMinutesRemainingToDriveFocusTask = 0;

                        //dates could be a day or more off if not using DateDifference
                        if (tpd.TaskDependency.Type == PjTaskLinkType.pjFinishToStart || tpd.TaskDependency.Type == PjTaskLinkType.pjStartToStart)
                        {
                            workingMinutesRemainingToDriveFocusTask = app.DateDifference(originalDateValue, wouldBeDatePlusMinutesCorrected, cal);
                        }
                        else
                        {
                            if (wouldBeDatePlusMinutes >= originalEndDateValue)
                            {
                                workingMinutesRemainingToDriveFocusTask = app.DateDifference(originalEndDateValue, wouldBeDatePlusMinutesCorrected, cal);
                            }
                        }

                        //if the new date stops driving the test focus task as it was previously, it must be too early
                        if ((tpt.DrivingSlackMinutesToFocusTask - workingMinutesRemainingToDriveFocusTask) <= 0)
                        {
                            if (mpd == 1) //needs to exit both loops here
                            {
                                flag = true;
                                currentDrivingSlackVal = ((tempDrivingSlack - 1) + tpd.DrivingSlackMinutes);
                            }
                            else if (mpd == 60) //at this clause, we've reached a mpd = 60 too early, need to adj to 1
                            {
                                tempDrivingSlack -= mpd;
                                mpd = 1;
                                tempDrivingSlack += mpd;
                            }
                            else
                            {
                                tempDrivingSlack -= mpd; //since we've already begun traversing the slack

                                mpd = 60;

                                tempDrivingSlack += mpd;
                            }
                        }
                        else //if it's still driving the test focus task, it's not crossing over the tipping point yet
                        {
                            tempDrivingSlack += mpd;
                        }

                    }
                    while (!flag);
                }
                else //calendars are same so slack is same as original task dependency driving slack value
                {
                    currentDrivingSlackVal += tpd.DrivingSlackMinutes;
                }
            }
            else //calendars are same so slack is same as original task dependency driving slack value
            {
                currentDrivingSlackVal += tpd.DrivingSlackMinutes;
            }

            return currentDrivingSlackVal;
        }

        private int GetPathCurrentDrivingSlack3(TracePathTask tpt, TracePathDependency tpd)
        {
            var currentDrivingSlackVal = tpt.DrivingSlackMinutesToFocusTask; //avoid side effects

            var cal = tpt.Task.TaskCalendar();

            var dependencyTask = GetTaskDependencyTask(tpd);
            var taskDependencyCal = dependencyTask.TaskCalendar();

            // The adjustment applies only when the two tasks use different calendars and slack has
            // already built up. Otherwise the link's own slack is simply added.
            if (cal.Guid != taskDependencyCal.Guid && currentDrivingSlackVal > 0) //if calendars are different
            {
                //if values are the same but the test focus task is in an opposite time calendar workday category,
                //adding 1 minute would exceed the driving date and would make time become 12:00 am on the
                //prior or next day

                var founnd = false;

                var originalDateValue = tpt.Task.Start;
                var originalEndDateValue = tpt.Task.Finish;

                var wouldBeDate = GetWouldBeDrivingDate(tpd);

                var app = tpt.Task.GetApplication();
                // The search walks one minute at a time on the linked task's calendar until the
                // focus task would no longer be driven. i - 1 is the last minute that still drives
                // it.
                var i = 1;

                do
                {
                    DateTime wouldBeDatePlusMinutes;

                    //increase duration methodology
                    wouldBeDatePlusMinutes = app.DateAdd(wouldBeDate, i, taskDependencyCal);

                    // This compares the calendar result with a plain clock step. If the calendar
                    // jumped into the next day or hour, one minute is taken back so the date stays
                    // at the end of the current working period.
                    if (wouldBeDate.AddMinutes(i).Day != wouldBeDatePlusMinutes.Day) //if new wouldBeDate crosses day boundary
                    {
                        wouldBeDatePlusMinutes = app.DateSubtract(wouldBeDatePlusMinutes, 1, taskDependencyCal); //subtract 1 so we don't include the next day
                    }
                    else if (wouldBeDatePlusMinutes.Hour != wouldBeDatePlusMinutes.AddMinutes(1).Hour) // if crosses hour boundary
                    {
                        wouldBeDatePlusMinutes = app.DateSubtract(wouldBeDatePlusMinutes, 1, taskDependencyCal); //subtract 1 so we don't include the next day
                    }

                    var workingMinutesRemainingToDriveFocusTask = 0;

                    //dates could be a day or more off if not using DateDifference
                    if (tpd.TaskDependency.Type == PjTaskLinkType.pjFinishToStart || tpd.TaskDependency.Type == PjTaskLinkType.pjStartToStart)
                    {
                        workingMinutesRemainingToDriveFocusTask = app.DateDifference(originalDateValue, wouldBeDatePlusMinutes, cal);
                    }
                    else
                    {
                        if (wouldBeDatePlusMinutes >= originalEndDateValue)
                        {
                            workingMinutesRemainingToDriveFocusTask = app.DateDifference(originalEndDateValue, wouldBeDatePlusMinutes, cal);
                        }
                    }

                    if ((tpt.DrivingSlackMinutesToFocusTask - workingMinutesRemainingToDriveFocusTask) <= 0)
                    {
                        int remainingDriverDur = tpt.Task.Duration;

                        DateTime backOutEarlyStart, backOutEarlyFinish;

                        if (tpd.TaskDependency.Type == PjTaskLinkType.pjFinishToStart || tpd.TaskDependency.Type == PjTaskLinkType.pjStartToStart)
                        {
                            backOutEarlyStart = app.DateAdd(wouldBeDatePlusMinutes, 1, cal);
                            backOutEarlyStart = app.DateSubtract(backOutEarlyStart, 1, cal);
                            backOutEarlyFinish = app.DateAdd(backOutEarlyStart, remainingDriverDur, cal);
                        }
                        else
                        {
                            backOutEarlyFinish = app.DateAdd(wouldBeDatePlusMinutes, 1, cal);
                            originalEndDateValue = app.DateSubtract(backOutEarlyFinish, 1, cal);
                            backOutEarlyStart = app.DateSubtract(backOutEarlyFinish, remainingDriverDur, cal);
                        }

                        var remainingDrivenDur = 0;

                        if (tpt.PathDependency.TaskDependency.DateDriver() == StartOrFinish.Finish)
                        {
                            remainingDrivenDur = app.DateDifference(originalDateValue, backOutEarlyStart, cal);
                        }
                        else
                        {
                            remainingDrivenDur = app.DateDifference(originalEndDateValue, backOutEarlyFinish, cal);
                        }

                        // When the backed-out dates leave at least the full slack, only the minute
                        // offset counts. Otherwise the shortfall is added to it.
                        if (remainingDrivenDur >= tpt.DrivingSlackMinutesToFocusTask)
                        {
                            currentDrivingSlackVal = (i - 1);
                        }
                        else
                        {
                            currentDrivingSlackVal = ((i - 1) + (tpt.DrivingSlackMinutesToFocusTask - remainingDrivenDur));
                        }
                        founnd = true;
                    }
                    else
                    {
                        i++; //tracks the test focus task's slack incrementally
                    }
                }
                while (!founnd);
            }
            else //calendars are same so slack is same as original task dependency driving slack value
            {
                currentDrivingSlackVal += tpd.DrivingSlackMinutes;
            }

            return currentDrivingSlackVal;
        }

        /// <summary>
        /// Gets the predecessor task's finish or successor task's start from the trace path task's driving
        /// slack minutes to focus task, which would be able to be driven if there were no duration at all.
        /// </summary>
        /// <param name="tpd"></param>
        private DateTime GetWouldBeDrivingDate(TracePathDependency tpd)
        {
            var app = tpd.TaskDependency.GetApplication();

            var t = tpd.TaskDependency.From;
            var cal = t.TaskCalendar();

            DateTime wouldBeDate;

            // A start-driven successor is measured from the predecessor's finish; any other link
            // is measured from its start.
            if (tpd.TaskDependency.DateDriver() == StartOrFinish.Start)
            {
                wouldBeDate = t.Finish;
            }
            else
            {
                wouldBeDate = t.Start;
            }

            wouldBeDate = app.DateAdd(wouldBeDate, tpd.DrivingSlackMinutes, cal);

            int lag = tpd.TaskDependency.Lag;

            // Non-elapsed lag is added as plain clock minutes. Elapsed lag goes through the
            // calendar, and negative lag is subtracted as its absolute value.
            if (!tpd.TaskDependency.IsLagElapsed())
            {
                wouldBeDate = wouldBeDate.AddMinutes(lag);
            }
            else
            {
                if (lag > 0)
                {
                    wouldBeDate = app.DateAdd(wouldBeDate, lag, cal); //can't use midnight corrected version here
                }
                else
                {
                    lag = Math.Abs(lag);
                    wouldBeDate = app.DateSubtract(wouldBeDate, lag, cal);
                }
            }

            //corrects the eod or tipping point due (from time beginning at midnight) to the resulting wouldBeDate being at midnight
            var tempBeginningPointer = app.DateAdd(wouldBeDate, 1, cal);

            if (tempBeginningPointer.Day != wouldBeDate.AddMinutes(1).Day) //if new wouldBeDate crosses day boundary
            {
                tempBeginningPointer = app.DateSubtract(tempBeginningPointer, 1, cal); //subtract 1 so we don't include the next day
            }
            else if (tempBeginningPointer.Hour != wouldBeDate.AddMinutes(1).Hour) // if crosses hour boundary
            {
                tempBeginningPointer = app.DateSubtract(tempBeginningPointer, 1, cal); //subtract 1 so we don't include the next day
            }

            wouldBeDate = tempBeginningPointer;

            return wouldBeDate;
        }

        private DateTime GetDrivingDate(TracePathDependency tpd)
        {
            DateTime drivingDate;

            var t = tpd.TaskDependency.From;

            // Finish-to-start and finish-to-finish links are driven by the predecessor's finish;
            // the other link types are driven by its start.
            if (tpd.TaskDependency.Type == PjTaskLinkType.pjFinishToStart || tpd.TaskDependency.Type == PjTaskLinkType.pjFinishToFinish)
            {
                drivingDate = t.Finish;
            }
            else
            {
                drivingDate = t.Start;
            }

            return drivingDate;
        }

        private int GetPathCurrentDrivingSlack2(TracePathTask currentTpt)
        {
            if (currentTpt == null)
            {
                return 0;
            }

            var currentDrivingSlackVal = currentTpt.DrivingSlackMinutesToFocusTask; //avoid side effects
            var tpd = currentTpt.PathDependency;

            TracePathTask nextTpt;

            //get the correct next trace path task in the downstream path
            if (_settings.TracePathOption == PathDirection.Predecessors)
            {
                //get the path that comes after the current task from a path that goes backwards toward its driving dependencies
                nextTpt = TracePathTasks.Where(tempTpt => GetUID(tpd.TaskDependency.To) == GetUID(tempTpt.Task)).FirstOrDefault();
            }
            else
            {
                //get the path that comes after the current task from a path that goes forwards toward its driven dependencies
                nextTpt = TracePathTasks.Where(tempTpt => GetUID(tpd.TaskDependency.From) == GetUID(tempTpt.Task)).FirstOrDefault();
            }

            var cal = currentTpt.Task.TaskCalendar();
            var taskDependencyCal = nextTpt?.Task.TaskCalendar();

            var app = currentTpt.Task.GetApplication();

            while (nextTpt != null)
            {
                if (tpd.TaskDependency.DateDriver() == StartOrFinish.Start)
                {
                    DateTime drivingDate = currentTpt.Task.Finish;

                    DateTime wouldBeDatePlusMinutes = nextTpt.Task.Start;

                    //determines easiest way to get there
                    wouldBeDatePlusMinutes = app.DateAdd(drivingDate, tpd.DrivingSlackMinutes, cal);
                }

                //move on to the next trace path task in the downstream path; the focus task has no path dependency and ends the walk
                currentTpt = nextTpt;
                tpd = currentTpt.PathDependency;
                nextTpt = tpd == null ? null : TracePathTasks.Where(tempTpt => GetUID(_settings.TracePathOption == PathDirection.Predecessors ? tpd.TaskDependency.To : tpd.TaskDependency.From) == GetUID(tempTpt.Task)).FirstOrDefault();
            }

            return currentDrivingSlackVal;
        }

        private bool CalendarsAreDifferent(TracePathTask tpt, TracePathDependency tpd)
        {
            var cal = tpt.Task.TaskCalendar();

            var dependencyTask = GetTaskDependencyTask(tpd);

            var taskDependencyCal = dependencyTask.TaskCalendar();

            // Calendars are compared by Guid, so two calendars with identical working time but
            // different Guids still count as different.
            return cal.Guid != taskDependencyCal.Guid;
        }
    }
}
