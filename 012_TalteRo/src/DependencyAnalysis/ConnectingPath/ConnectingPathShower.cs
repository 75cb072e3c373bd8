/*
 * Turns a computed connecting path into a project view: it gathers the unique IDs of the path
 * tasks plus the start and end points, optionally switches view and table, filters the view to
 * those IDs, rewrites the trace log and driving slack fields, optionally groups, sorts, and
 * locates the start task. ShowDependencyPath stores the settings in _settings first, and the
 * private helpers read that field, so they depend on being reached through it.
 */
using Exception = System.Exception;
using System;
using System.Linq;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;

namespace TalteRo.DependencyAnalysis.ConnectingPath
{
    public class ConnectingPathShower : DependencyPathShowerBase<TalteRo.DependencyAnalysis.ConnectingPath.ConnectingPath, ConnectingPathSettings>
    {
        public override void ShowDependencyPath(TalteRo.DependencyAnalysis.ConnectingPath.ConnectingPath cp, ConnectingPathSettings settings)
        {
            _settings = settings;
            // A missing path or a missing start or end point ends the call with an exception
            // before any view is changed.
            if (cp == null)
            {
                throw new Exception();
            }
            if (cp.Start == null || cp.End == null)
            {
                throw new Exception();
            }
            var tmpUIDs = cp.PathTasks.Select(pt => pt.UniqueID.ToString()).ToList();
            tmpUIDs.Add(cp.Start.UniqueID.ToString());
            tmpUIDs.Add(cp.End.UniqueID.ToString());

            if (tmpUIDs.Count == 0)
            {
                throw new Exception();
            }

            var app = cp.Start.PointTask.GetApplication();
            if (_settings.ChangeOutputView)
                app.ViewApply(_settings.OutputView);
            if (_settings.ChangeOutputTable)
                app.TableApply(_settings.OutputTable);



            // Summaries mode keeps summary tasks visible in the filter and orders rows by task ID;
            // any other display option hides summaries and orders by scheduled finish, then
            // scheduled start, then ID.
            var sumary = _settings.DisplayOption == TracePathDisplayOption.Summaries;
            MSPViewUtilities.FilterTaskViewForUniqueValues(app, PjField.pjTaskUniqueID, tmpUIDs, sumary);
            ClearLogFields(app.ActiveProject, new[] { _settings.DrivingSlackFromStartTaskField, _settings.DrivingSlackToEndTaskField, _settings.TraceLogField });
            SetLogFields(cp);

            // When parallel paths are separated, a group keyed on the trace log field is rebuilt,
            // applied by name, and summary tasks are turned on.
            if (_settings.SeparateParallelPaths)
            {
                BuildGroup(app.ActiveProject);
                app.GroupApply("SSI Path Analysis");
                app.SummaryTasksShow(true);
            }
            var sortName = app.FieldConstantToFieldName(PjField.pjTaskID);
            if (sumary)
            {
                app.Sort(sortName, true);
                app.OptionsViewEx(DisplaySummaryTasks: true);
            }
            else
            {
                app.OptionsViewEx(DisplaySummaryTasks: false);
                var earlyField =
                    app.FieldConstantToFieldName(PjField.pjTaskScheduledFinish);
                var lateFiled =
                    app.FieldConstantToFieldName(PjField.pjTaskScheduledStart);
                app.Sort(earlyField, true, lateFiled, true, sortName, true);
            }

            MSPViewUtilities.FindValueInTaskView(app.ActiveProject, PjField.pjTaskUniqueID,
                cp.Start.UniqueID.ToString());
        }

        /// <summary>
        /// Writes nothing at all when the trace log field is pjUnknown, even if slack output is
        /// enabled. PathTasks must have at least one entry, because the start point copies the
        /// trace log of PathTasks[0].
        /// </summary>
        private void SetLogFields(TalteRo.DependencyAnalysis.ConnectingPath.ConnectingPath cp)
        {
            if (_settings.TraceLogField == PjField.pjUnknown)
            {
                return;
            }
            // The starting value of 480 minutes per day is replaced by the start or end task's
            // calendar minutes per day when that slack output is enabled and has a field.
            var driveFromStartMinutesPerDay = 480.0;
            var driveToEndMinutesPerDay = 480.0;
            if (_settings.CalculateDrivingSlackFromStartTask && _settings.DrivingSlackFromStartTaskField != PjField.pjUnknown)
            {
                driveFromStartMinutesPerDay = cp.Start.PointTask.TaskCalendar().MinutesPerDay();
            }

            if (_settings.CalculateDrivingSlackToEndTask &&
                _settings.DrivingSlackToEndTaskField != PjField.pjUnknown)
            {
                driveToEndMinutesPerDay = cp.End.PointTask.TaskCalendar().MinutesPerDay();
            }
            cp.Start.PointTask.TrySetField(_settings.TraceLogField, cp.PathTasks[0].TraceLog);

            // Each path task gets its own trace log and, when enabled, each slack as days from
            // GetDrivingSlackDays written as text.
            foreach (var pt in cp.PathTasks)
            {
                pt.PathTask.TrySetField(_settings.TraceLogField, pt.TraceLog);
                if (_settings.CalculateDrivingSlackFromStartTask && _settings.DrivingSlackFromStartTaskField != PjField.pjUnknown)
                {
                    var days = GetDrivingSlackDays(driveFromStartMinutesPerDay, pt, true);
                    pt.PathTask.TrySetField(_settings.DrivingSlackFromStartTaskField, days.ToString());
                }

                if (_settings.CalculateDrivingSlackToEndTask && _settings.DrivingSlackToEndTaskField != PjField.pjUnknown)
                {
                    var days = GetDrivingSlackDays(driveToEndMinutesPerDay, pt, false);
                    pt.PathTask.TrySetField(_settings.DrivingSlackToEndTaskField, days.ToString());
                }
            }
        }

        /// <summary>
        /// Rethrows if the trace log field name lookup fails and returns without a group if the
        /// name is blank; an existing group of the same name in any letter case is deleted before
        /// the new one is added, and COM errors while building it are swallowed.
        /// </summary>
        private void BuildGroup(Project prj)
        {
            string fieldName;

            try
            {
                fieldName = prj.GetApplication().FieldConstantToFieldName(_settings.TraceLogField);
            }
            catch (Exception)
            {
                throw;
            }
            if (String.IsNullOrWhiteSpace(fieldName))
            {
                return;
            }
            try
            {
                var sumary = _settings.DisplayOption == TracePathDisplayOption.Summaries;
                foreach (Group2 grp in prj.TaskGroups2)
                {
                    if (grp.Name.ToLower() == "ssi path analysis")
                    {
                        grp.Delete();
                    }
                }

                var nGroup = prj.TaskGroups2.Add("SSI Path Analysis", fieldName);
                nGroup.MaintainHierarchy = sumary;
                nGroup.GroupCriteria[1].FieldName = fieldName;
                nGroup.GroupCriteria[1].CellColorEx = MSPColorService.GetMSPColorIntFromHex("#DAA628");
                nGroup.GroupCriteria[1].FontColor = PjColor.pjBlack;
            }
            catch (System.Runtime.InteropServices.COMException)
            {

            }
        }

        /// <summary>
        /// Elapsed durations count 1440 minutes per day, others use the calendar figure: 960 slack
        /// minutes on a 480-minute calendar gives 2 days, but on an elapsed task 960 / 1440 gives
        /// about 0.67.
        /// </summary>
        private double GetDrivingSlackDays(double minutesPerDay, ConnectingPathTask pt,
            bool fromStart)
        {
            var dsMinutes = fromStart ? pt.DrivingSlackMinutesFromStartTask : pt.DrivingSlackMinutesToEndTask;
            return pt.PathTask.IsDurationElapsed() ? dsMinutes / 1440d : dsMinutes / minutesPerDay;
        }
    }
}
