/*
 * Strips sensitive content from the active Microsoft Project schedule, as chosen in an
 * ISanitizerSettings object, and then reports whether any task dates moved as a result.
 * SanitizeSchedule runs a fixed sequence of steps. It drops chosen fields that are absent from the
 * active project, sizes the progress bar, and deletes field definitions. It then snapshots tasks,
 * clears task fields and baselines, and recalculates. After that it cleans or deletes resources
 * and removes named views, tables, filters, groups, macros and properties. GetChangedTasks
 * compares the snapshots in _savedTaskData with the recalculated schedule, resets tasks that
 * moved, and lists those still different. The snapshots, _baselineCleared, beginningTask and the
 * progress text are reset at the end of every run.
 */
using Exception = System.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.Extensions;
using MSProjectUtilities.Fields;
using IMSPField = MSProjectUtilities.Fields.IMSPField;
using MSProjectUtilities.Tasks;
using Prism.Mvvm;
using CyraVik.Common.Globalization;
using CyraVik.Common.Logging;
using CyraVik.Common.ProgressIndication;
using Task = Microsoft.Office.Interop.MSProject.Task;

namespace TalteRo.Sanitization
{
    public partial class ScheduleSanitizer : BindableBase, IScheduleSanitizer, IDisposable
    {
        /// <summary>
        /// Shared progress counter: SetProgressKeeperMax adds up the expected step count in Max,
        /// and each step of the sanitization raises Value by one.
        /// </summary>
        private readonly IProgressKeeper _progressKeeper;
        private readonly ISSILogger logger;
        private ISanitizerSettings _sanitizerSettings;
        /// <summary>
        /// Set once BaselineClear has run in SanitizeTasks. It suppresses the per-task and
        /// sheet-wide baseline work/cost clearing, and it makes GetChangedTasks restore baseline
        /// dates on every saved task. SanitizeSchedule resets it when it finishes.
        /// </summary>
        private bool _baselineCleared;
        /// <summary>
        /// First task in SanitizeTasks that is not external and whose UniqueID is not 0, which
        /// excludes the project summary task. SanitizeSchedule reselects it after the run and then
        /// drops the reference.
        /// </summary>
        private Task beginningTask;
        /// <summary>
        /// Chooses the progress text prefix: true during the main steps, false while
        /// GetChangedTasks double-checks dates.
        /// </summary>
        private bool sanitizingSchedule;

        public ISanitizerSettings SanitizerSettings
        {
            get => _sanitizerSettings;
            // Prism's SetProperty stores the value and raises PropertyChanged only when the new
            // value differs from the old one.
            set => SetProperty(ref _sanitizerSettings, value);
        }

        /// <summary>
        /// Holds the settings and collaborators only; no schedule work happens until
        /// SanitizeSchedule is called.
        /// </summary>
        public ScheduleSanitizer(ISanitizerSettings sanitizerSettings, IMSPHelper mspHelper, IProgressKeeper progressKeeper, ISSILogger logger)
        {
            _savedTaskData = new List<IResetableMSPTask>();
            SanitizerSettings = sanitizerSettings;
            _mspHelper = mspHelper;
            _progressKeeper = progressKeeper;
            this.logger = logger;
            _baselineCleared = false;
        }

        /// <summary>
        /// Runs the whole sanitization against the active project and returns Success, Warning
        /// (tasks changed dates) or Failure. Any exception inside the try becomes a Failure result
        /// with null ChangedTasks, and its message and stack trace are logged. The cleanup after
        /// the try (reselecting a task, disposing snapshots, filling the progress bar) runs on both
        /// paths.
        /// </summary>
        public ScheduleSanitizationResult SanitizeSchedule()
        {
            // Only Value is reset here. SetProgressKeeperMax adds to Max with += rather than
            // assigning it.
            _progressKeeper.Value = 0;
            
            // Runs outside the try, so an exception from the field check reaches the caller
            // instead of becoming a Failure result.
            ScrubFieldsToSanitize();
                
            ScheduleSanitizationResult retSanitizeResult;
            try
            {
                sanitizingSchedule = true;

                SetProgressKeeperMax();

                // Task field edits go through SetTaskFieldByID, which works on the rows of a task
                // view, so a normal task view must be active first.
                SetViewForSanitization(true);

                // Field definitions are deleted before any task values are touched;
                // SanitizeTaskFields later reads the same FieldsToSanitize list.
                SanitizeFields();
                
                SanitizeTasks();

                // Recalculates after task work, cost and baseline changes and before resources are
                // deleted or cleaned.
                _mspHelper.Application.CalculateProject();

                SanitizeResources();
                
                SanitizeProjectItems();

                // Switching the flag before GetSanitizationResult makes the progress text read
                // "Double checking tasks" for the comparison pass.
                sanitizingSchedule = false;
                
                retSanitizeResult = GetSanitizationResult();
            }
            catch (Exception ex)
            {
                retSanitizeResult = new ScheduleSanitizationResult
                {
                    Result = SanitizationResult.Failure,
                    Message = "Sanitization failed. Check the log for more information.",
                    ChangedTasks = null
                };
                
                logger.Log(ex.Message);
                logger.Log(ex.StackTrace);
            }

            // Moves the selection back onto the first real task seen in SanitizeTasks. The second
            // argument to Select is passed as false.
            if (beginningTask != null)
            {
                beginningTask.Select(_mspHelper.MultiProject, false);
                beginningTask = null;
            }

            // Each snapshot is cast to IDisposable, so an IResetableMSPTask implementation that is
            // not disposable throws InvalidCastException here.
            _savedTaskData.ForEach(rt =>
            {
                ((IDisposable)rt).Dispose();
            });
            _savedTaskData.Clear();

            _baselineCleared = false;

            // Forces the bar to full, whatever count the steps actually reached.
            _progressKeeper.Value = _progressKeeper.Max;
            _progressKeeper.Message = string.Empty;

            return retSanitizeResult;
        }

        /// <summary>
        /// Narrows SanitizerSettings.FieldsToSanitize to fields that exist in the active project,
        /// writing the filtered array back into the settings. For example, if three fields are
        /// chosen and one is missing from the active project, the settings keep the other two.
        /// Every later step reads the narrowed list.
        /// </summary>
        private void ScrubFieldsToSanitize()
        {
            //Builtin fields are used in .ProjectSummaryTask.GetField in constructor to set default checkmarks.
            //Odd things occur if those tasks are not in the active project, when these same fields are being used for sanitization.
            //Specifically, the tasks calculate to null with the error "tasks with missing dependencies"
            //For example, non-collapsing baselines calculate to 0 baseline duration.

            var tempFieldsToSanitize = _sanitizerSettings.FieldsToSanitize.ToList();

            // Loops over the original sequence while removing from a separate copy, so the
            // collection being enumerated is never modified.
            foreach (var field in _sanitizerSettings.FieldsToSanitize)
            {
                if (!MSPFieldHelper.DoesFieldExistInActiveProject(_mspHelper.Application, field))
                {
                    tempFieldsToSanitize.Remove(field);
                }
            }

            _sanitizerSettings.FieldsToSanitize = tempFieldsToSanitize.ToArray();
        }

        /// <summary>
        /// Builds "Sanitizing schedule... N%" or "Double checking tasks... N%" from Value/Max. For
        /// example, Value 45 and Max 200 give 22.5, and Math.Round's default to-even rule makes it
        /// 22. A Value above Max is capped at 100.
        /// </summary>
        private string GetUpdatedProgressMessage()
        {
            string updatedMessage;
            var numericalValue = Math.Round((double)_progressKeeper.Value / _progressKeeper.Max * 100, 0);

            if (numericalValue > 100)
            {
                numericalValue = 100;
            }

            if (sanitizingSchedule)
            {
                updatedMessage = "Sanitizing schedule... " + numericalValue + "%";
            }
            else
            {
                updatedMessage = "Double checking tasks... " + numericalValue + "%";
            }

            return updatedMessage;
        }

        /// <summary>
        /// Passing true ensures a normal task view is active; passing false ensures a resource
        /// sheet is active. ScreenUpdating and Calculation are read before the switch and written
        /// back afterwards, so any change made while applying a view does not persist.
        /// </summary>
        private void SetViewForSanitization(bool tasks)
        {
            var screenUpdating = _mspHelper.Application.ScreenUpdating;
            var calculation = _mspHelper.Application.Calculation;

            var isTaskView = _mspHelper.Application.ActiveProject.IsActiveViewANormalTaskView();
            
            if (tasks)
            {
                if (!isTaskView)
                {
                    _mspHelper.Application.ActiveProject.ApplyFirstNormalTaskView();
                }
            }
            else
            {
                if (isTaskView)
                {
                    _mspHelper.Application.ActiveProject.ApplyFirstResourceSheetView();
                }
            }

            _mspHelper.Application.ScreenUpdating = screenUpdating;
            _mspHelper.Application.Calculation = calculation;
        }

        /// <summary>
        /// Always builds a Success result first and downgrades it to Warning when GetChangedTasks
        /// returns anything.
        /// </summary>
        private ScheduleSanitizationResult GetSanitizationResult()
        {
            var changedTasks = GetChangedTasks();

            var ret = new ScheduleSanitizationResult
            {
                Result = SanitizationResult.Success,
                Message = "Sanitization Complete with no issues!",
                ChangedTasks = changedTasks
            };

            // An empty list keeps Success; ChangedTasks is then an empty list, not null.
            if (changedTasks.Any())
            {
                ret.Result = SanitizationResult.Warning;
                ret.Message =
                    "Sanitization Complete. Warning, some tasks have changed from their original start and finish dates. Would you like to create a report to see the differences?";
            }

            return ret;
        }

        /// <summary>
        /// Returns the saved tasks whose start or finish still differs from the snapshot after an
        /// attempted reset. It also restores baseline dates when the whole baseline was cleared.
        /// The list is empty when no snapshots were taken (see SaveTaskData), because the filters
        /// below then have nothing to work on.
        /// </summary>
        private List<ChangedTaskModel> GetChangedTasks()
        {
            var ret = new List<ChangedTaskModel>();

            var changedResetableTasks = new List<IResetableMSPTask>();

            // Recalculates first so the comparisons below see the schedule as it stands after all
            // the sanitizing edits.
            _mspHelper.Application.CalculateProject();

            // A task becomes a candidate if either its start/finish or its percent complete
            // differs from the snapshot.
            changedResetableTasks = _savedTaskData
                .Where(rt => !rt.IsTaskTheSameStartAndFinish() || !rt.IsTaskTheSamePercentComplete()).ToList();

            _progressKeeper.Value = 0;
            // After BaselineClear, every saved task restores its baseline dates and duration, so
            // Max covers both passes. For example, 50 snapshots with 3 candidates give a Max of
            // 53.
            if (_baselineCleared)
            {
                _progressKeeper.Max = changedResetableTasks.Count + _savedTaskData.Count;
                _savedTaskData.ForEach(rt =>
                {
                    rt.ResetBaselineDatesAndDuration();
                    _progressKeeper.IncrementProgressValue(1, GetUpdatedProgressMessage());
                });
            }
            else
            {
                _progressKeeper.Max = changedResetableTasks.Count;
            }


            if (changedResetableTasks.Any())
            {
                //Fix any "Impossible" datetime parsing issues
                //refreshing the field implementation doesn't seem to work for all projects, try this instead
                changedResetableTasks = changedResetableTasks.OrderBy(rt => rt.MSPTask.Finish).ToList();

                var screenUpdating = _mspHelper.Application.ScreenUpdating;
                var calculation = _mspHelper.Application.Calculation;
                // Screen updating is turned off and calculation set to manual, so each reset below
                // does not redraw or recalculate. The original settings are restored after the
                // single CalculateProject that follows.
                _mspHelper.Application.ScreenUpdating = false;
                _mspHelper.Application.Calculation = PjCalculation.pjManual;


                foreach (var rt in changedResetableTasks)
                {
                    // Each candidate writes its saved actual and forecast dates back, using the
                    // MultiProject context.
                    rt.ResetActualAndForecastDates(_mspHelper.MultiProject);
                    _progressKeeper.IncrementProgressValue(1,
                        GetUpdatedProgressMessage());
                }

                // One recalculation after all resets, so the final comparison sees the combined
                // effect.
                _mspHelper.Application.CalculateProject();

                _mspHelper.Application.ScreenUpdating = screenUpdating;
                _mspHelper.Application.Calculation = calculation;


                // Only tasks whose start or finish still differ are reported. For example, a task
                // that differed only in percent complete and whose dates match after recalculation
                // is dropped here.
                changedResetableTasks = changedResetableTasks.Where(rt => !rt.IsTaskTheSameStartAndFinish()).ToList();
                ret = changedResetableTasks.Select(rt => ChangedTaskModel.FromResetableTask(rt)).ToList();
            }

            return ret;
        }
        

        /// <summary>
        /// Sums the number of progress increments the run will make. In AllTasks mode the task
        /// count is doubled, because SaveTaskData and the SanitizeTasks loop each step once per
        /// task. For example, 100 local tasks, no subprojects and 5 fields give 200 + 10 + 10 = 220
        /// before the option-dependent additions.
        /// </summary>
        private void SetProgressKeeperMax()
        {
            if (SanitizerSettings.SanitizationOption == OperationOption.AllTasks)
            {
                // Counts only tasks that are not external, which matches the tasks the sanitizer
                // can edit.
                _progressKeeper.Max += _mspHelper.Application.ActiveProject.Tasks.ToArray()
                            .Where(t => t.ExternalTask == false).Count();

                if (_mspHelper.MultiProject.MSPSubProjects.Count > 0)
                {
                    // Takes away one step per entry in MultiProject.MSPSubProjects, then adds
                    // every task of each subproject's source project.
                    _progressKeeper.Max -= _mspHelper.MultiProject.MSPSubProjects.Count;

                    foreach (Subproject sp in _mspHelper.Application.ActiveProject.Subprojects)
                    {
                        _progressKeeper.Max += sp.SourceProject.Tasks.Count;
                    }
                }

                _progressKeeper.Max += _progressKeeper.Max;
                // Two steps per field: one in SanitizeFields and one in SanitizeTaskFields.
                _progressKeeper.Max += SanitizerSettings.FieldsToSanitize.Count() * 2; //Setting standard & custom fields
            }
            
            if (SanitizerSettings.SanitizationOption == OperationOption.SelectedTasks)
            {
                // Selected mode steps once per selected task and once per field; SanitizeFields
                // makes no steps in this mode.
                _progressKeeper.Max +=  _mspHelper.Application.ActiveSelection.Tasks.Count;
                _progressKeeper.Max += SanitizerSettings.FieldsToSanitize.Count();
            }

            if (SanitizerSettings.DeleteResourceAssignments || (SanitizerSettings.DeleteResourceSheet && SanitizerSettings.SanitizationOption == OperationOption.AllTasks))
            {
                // Six steps, one for each of the six fixed SetTaskFieldByID writes in
                // SanitizeTaskFields that remove resource data.
                _progressKeeper.Max += 6;
            }

            if (_sanitizerSettings.ClearBaselineWork)
            {
                // One step for baseline work, made either by BaselineClear in SanitizeTasks or by
                // the sheet-wide write in SanitizeTaskFields.
                _progressKeeper.Max++;
            }

            if (_sanitizerSettings.ClearBaselineCost)
            {
                _progressKeeper.Max++;
            }

            if (SanitizerSettings.DeleteResourceSheet || SanitizerSettings.ClearResourceCostRates)
            {
                // One step per resource in the master and in each subproject's source project,
                // matching the loops in DeleteResourceSheet and SanitizeResourceSheet.
                _progressKeeper.Max += _mspHelper.Application.ActiveProject.Resources.Count;
                
                foreach (Subproject sp in _mspHelper.Application.ActiveProject.Subprojects)
                {
                    _progressKeeper.Max += sp.SourceProject.Resources.Count;
                }
            }

            // Ten steps, one for each call in SanitizeProjectItems.
            _progressKeeper.Max += 10; //Additional clearing for each type
        }

        /// <summary>
        /// Deletes field definitions only in AllTasks mode. Fields for which GetMSPField returns
        /// null are skipped, but they still advance progress.
        /// </summary>
        private void SanitizeFields()
        {
            if (SanitizerSettings.SanitizationOption == OperationOption.AllTasks)
            {
                foreach (PjField f in SanitizerSettings.FieldsToSanitize)
                {
                    var mspField = GetMSPField(f);
                    if (mspField != null)
                    {
                        // Fields whose constant name contains "Baseline", and fields with an
                        // undefined data type, are left in place rather than deleted. Progress
                        // still advances for every field.
                        if (!mspField.FieldConstant.ToString().Contains("Baseline") && mspField.DataType != MSPFieldDataType.Misc)
                        {
                            MSPProjectExtensions.DeleteField(_mspHelper.Application.ActiveProject, mspField);
                        }
                    }

                    _progressKeeper.IncrementProgressValue(1, GetUpdatedProgressMessage());
                }
            }
        }

        /// <summary>
        /// Builds an IMSPField from the constant. Enterprise fields are replaced by the matching
        /// entry from the Project Server's saved enterprise fields, which is null when none
        /// matches. Every caller checks for null.
        /// </summary>
        private IMSPField GetMSPField(PjField f)
        {
            IMSPField ret = MSPField.FromFieldConstant(f, _mspHelper.Application);

            if (ret.IsEnterprise)
            {
                ret = _mspHelper.ProjectServer.GetSavedEnterpriseFields()
                    .Where(ef => ef.FieldConstant == f).FirstOrDefault();
            }

            return ret;
        }

        /// <summary>
        /// Takes the before-snapshots used by GetChangedTasks, but only when deleting resources or
        /// assignments or clearing baseline work or cost. These are the options that can move
        /// dates, and with none of them set nothing is saved. In AllTasks mode the project summary
        /// task is saved as well.
        /// </summary>
        private void SaveTaskData()
        {
            if (SanitizerSettings.DeleteResourceSheet || SanitizerSettings.DeleteResourceAssignments ||
                SanitizerSettings.ClearBaselineCost || SanitizerSettings.ClearBaselineWork)
            {
                Task[] tasks;

                if (SanitizerSettings.SanitizationOption == OperationOption.AllTasks)
                {
                    tasks = _mspHelper.Application.ActiveProject.GetTaskArray(OperationOption.AllTasks);

                    var rt = ResetableMSPTask.FromTask(_mspHelper.Application.ActiveProject.ProjectSummaryTask);
                    _savedTaskData.Add(rt);
                }
                else
                {
                    tasks = _mspHelper.Application.ActiveProject.GetTaskArray(OperationOption.SelectedTasks);
                }

                foreach (var t in tasks)
                {
                    if (t != null)
                    {
                        var rt = ResetableMSPTask.FromTask(t);
                        _savedTaskData.Add(rt);
                    }

                    // Progress advances for every array slot, including null entries that are not
                    // saved.
                    _progressKeeper.IncrementProgressValue(1, GetUpdatedProgressMessage());
                }
            }
        }

        /// <summary>
        /// Saves snapshots, clears baselines and task fields, and then walks the task array for
        /// per-task baseline clearing. In AllTasks mode the project summary task is shown for the
        /// duration and its display setting is restored at the end.
        /// </summary>
        private void SanitizeTasks()
        {
            var displaySummaryTask = _mspHelper.Application.ActiveProject.DisplayProjectSummaryTask;

            if (SanitizerSettings.SanitizationOption == OperationOption.AllTasks)
            {
                _mspHelper.Application.ActiveProject.DisplayProjectSummaryTask = true;
            }
            
            // Snapshots have to be taken before any field or baseline is cleared, or they would
            // hold the sanitized values.
            SaveTaskData();

            Task[] tasks = null;

            //This method includes the project summary task
            if (SanitizerSettings.SanitizationOption == OperationOption.AllTasks)
            {
                tasks = _mspHelper.Application.ActiveProject.GetTaskArray(OperationOption.AllTasks);

                if (_sanitizerSettings.ClearBaselineWork && _sanitizerSettings.ClearBaselineCost)
                {
                    // With both baseline options on, the whole baseline is cleared at once, for
                    // all tasks with true here and for the selection with false below. Setting
                    // _baselineCleared then skips the per-task and sheet-wide clears.
                    _mspHelper.Application.BaselineClear(true);
                    _progressKeeper.IncrementProgressValue(1, GetUpdatedProgressMessage());
                    _baselineCleared = true;
                }
            }


            //This method includes only the selected tasks
            if (SanitizerSettings.SanitizationOption == OperationOption.SelectedTasks)
            {
                tasks = _mspHelper.Application.ActiveProject.GetTaskArray(OperationOption.SelectedTasks);

                if (_sanitizerSettings.ClearBaselineWork && _sanitizerSettings.ClearBaselineCost)
                {
                    _mspHelper.Application.BaselineClear(false);
                    _progressKeeper.IncrementProgressValue(1, GetUpdatedProgressMessage());
                    _baselineCleared = true;
                }
            }

            
            // Sheet-wide field edits run before the per-task loop.
            SanitizeTaskFields();

            foreach (var t in tasks)
            {
                //Skip tasks not available in summary file because they can't be modified
                if (t != null && !t.ExternalTask)
                {
                    // The project summary task has UniqueID 0, so the first ordinary task becomes
                    // the one reselected at the end.
                    if (beginningTask == null && t.UniqueID != 0)
                    {
                        beginningTask = t;
                    }

                    // Per-task timescaled clearing runs only when BaselineClear has not already
                    // removed the baseline.
                    if (_sanitizerSettings.ClearBaselineWork && !_baselineCleared)
                    {
                        ClearBaselineResourceValues(t, ResourceDataType.Work);
                    }

                    if (_sanitizerSettings.ClearBaselineCost && !_baselineCleared)
                    {
                        ClearBaselineResourceValues(t, ResourceDataType.Cost);
                    }
                }

                _progressKeeper.IncrementProgressValue(1, GetUpdatedProgressMessage());
            }

            if (SanitizerSettings.SanitizationOption == OperationOption.AllTasks)
            {
                _mspHelper.Application.ActiveProject.DisplayProjectSummaryTask = displaySummaryTask;
            }
        }

        /// <summary>
        /// Clears every chosen task field, and the resource-related task values when assignments or
        /// the resource sheet are being removed. In AllTasks mode ShowAll expands the outline and
        /// SelectSheet selects every row. Each SetTaskFieldByID call passes true for all selected
        /// tasks, so it applies to the whole sheet; in SelectedTasks mode it applies to the user's
        /// selection.
        /// </summary>
        private void SanitizeTaskFields()
        {
            if (SanitizerSettings.SanitizationOption == OperationOption.AllTasks)
            {
                _mspHelper.Application.ActiveProject.ShowAll(true);
                _mspHelper.Application.SelectSheet();
            }

            foreach (var f in SanitizerSettings.FieldsToSanitize)
            {
                // Resource fields are skipped here and handled in SanitizeResourceFields. Progress
                // advances for each task field, including fields that are not writable.
                if (MSPFieldHelper.GetFieldEntity(f) == MSPEntityType.Task)
                {
                    if (_mspHelper.Application.ActiveProject.IsFieldWritable(f, true))
                    {
                        var mspField = GetMSPField(f);

                        if (mspField != null)
                        {
                            // Flag fields are set to "No"; every other data type is cleared to an
                            // empty string.
                            if (mspField.DataType == MSPFieldDataType.Flag)
                            {
                                _mspHelper.Application.SetTaskFieldByID(f, "No", true, false, Missing.Value, Missing.Value);
                            }
                            else
                            {
                                //Notes are tricky, so need special handling
                                //https://productforums.google.com/forum/#!topic/project/ioMgp0i1_Wo for details
                                if (f == PjField.pjTaskNotes)
                                {
                                    // The notes field is cleared by writing to the sheet notes
                                    // field instead.
                                    _mspHelper.Application.SetTaskFieldByID(PjField.pjTaskSheetNotes, string.Empty, true, false, Missing.Value, Missing.Value);
                                }
                                else
                                {
                                    _mspHelper.Application.SetTaskFieldByID(f, string.Empty, true, false, Missing.Value, Missing.Value);
                                }
                            }
                        }
                    }

                    _progressKeeper.IncrementProgressValue(1, GetUpdatedProgressMessage());
                }
            }
                

            if (SanitizerSettings.DeleteResourceAssignments || (SanitizerSettings.DeleteResourceSheet && SanitizerSettings.SanitizationOption == OperationOption.AllTasks))
            {
                // With the task type set to Fixed Duration and effort-driven turned off, clearing
                // resource names and zeroing work and cost leaves task durations unchanged under
                // Project's scheduling rules.
                _mspHelper.Application.SetTaskFieldByID(PjField.pjTaskType, "Fixed Duration", true, false, Missing.Value, Missing.Value);
                _progressKeeper.IncrementProgressValue(1, GetUpdatedProgressMessage());

                _mspHelper.Application.SetTaskFieldByID(PjField.pjTaskEffortDriven, "No", true, false, Missing.Value, Missing.Value);
                _progressKeeper.IncrementProgressValue(1, GetUpdatedProgressMessage());

                _mspHelper.Application.SetTaskFieldByID(PjField.pjTaskResourceNames, string.Empty, true, false, Missing.Value, Missing.Value);
                _progressKeeper.IncrementProgressValue(1, GetUpdatedProgressMessage());

                _mspHelper.Application.SetTaskFieldByID(PjField.pjTaskWork, "0", true, false, Missing.Value, Missing.Value);
                _progressKeeper.IncrementProgressValue(1, GetUpdatedProgressMessage());

                _mspHelper.Application.SetTaskFieldByID(PjField.pjTaskCost, "0", true, false, Missing.Value, Missing.Value);
                _progressKeeper.IncrementProgressValue(1, GetUpdatedProgressMessage());

                _mspHelper.Application.SetTaskFieldByID(PjField.pjTaskFixedCost, "0", true, false, Missing.Value, Missing.Value);
                _progressKeeper.IncrementProgressValue(1, GetUpdatedProgressMessage());
            }

            // Zeros the task-level baseline work total across the sheet; the per-task loop in
            // SanitizeTasks clears the matching daily values.
            if (_sanitizerSettings.ClearBaselineWork && !_baselineCleared)
            {
                _mspHelper.Application.SetTaskFieldByID(PjField.pjTaskBaselineWork, "0", true, false, Missing.Value, Missing.Value);
                _progressKeeper.IncrementProgressValue(1, GetUpdatedProgressMessage());
            }

            if (_sanitizerSettings.ClearBaselineCost && !_baselineCleared)
            {
                _mspHelper.Application.SetTaskFieldByID(PjField.pjTaskBaselineCost, "0", true, false, Missing.Value, Missing.Value);
                _progressKeeper.IncrementProgressValue(1, GetUpdatedProgressMessage());
            }
        }

        /// <summary>
        /// Zeros a task's daily baseline work or cost between its BaselineStart and BaselineFinish,
        /// then does the same for each assignment and sets the assignment's BaselineWork or
        /// BaselineCost total to 0. A value that refuses the write is ignored, and the loop moves
        /// on to the next day.
        /// </summary>
        private void ClearBaselineResourceValues(Task t, ResourceDataType dataType)
        {
            PjTaskTimescaledData taskTimescaleTaskData = PjTaskTimescaledData.pjTaskTimescaledBaselineWork;
            PjAssignmentTimescaledData taskTimescaleResData = PjAssignmentTimescaledData.pjAssignmentTimescaledBaselineWork;

            if (dataType == ResourceDataType.Work)
            {
                taskTimescaleTaskData = PjTaskTimescaledData.pjTaskTimescaledBaselineWork;
                taskTimescaleResData = PjAssignmentTimescaledData.pjAssignmentTimescaledBaselineWork;
            }

            if (dataType == ResourceDataType.Cost)
            {
                taskTimescaleTaskData = PjTaskTimescaledData.pjTaskTimescaledBaselineCost;
                taskTimescaleResData = PjAssignmentTimescaledData.pjAssignmentTimescaledBaselineCost;
            }

            // Checks only the main baseline (pjBaseline), not the numbered ones.
            if (t.HasBaseline(PjBaselines.pjBaseline))
            {
                var timescaleValues = t.TimeScaleData(t.BaselineStart, t.BaselineFinish, taskTimescaleTaskData,
                    PjTimescaleUnit.pjTimescaleDays);

                foreach (TimeScaleValue value in timescaleValues)
                {
                    try
                    {
                        value.Value = 0;
                    }
                    catch (Exception e)
                    {
                    }
                }
            }

            // Assignment totals are zeroed even when the assignment has no baseline range to walk.
            foreach (Assignment a in t.Assignments)
            {
                if (a.HasBaseline())
                {
                    var assignmentTimescaleValues = a.TimeScaleData(a.BaselineStart, a.BaselineFinish,
                        taskTimescaleResData, PjTimescaleUnit.pjTimescaleDays);

                    foreach (TimeScaleValue value in assignmentTimescaleValues)
                    {
                        try
                        {
                            value.Value = 0;
                        }
                        catch (Exception e)
                        {
                        }
                    }
                }

                if (dataType == ResourceDataType.Work)
                {
                    a.BaselineWork = 0;
                }
                
                if (dataType == ResourceDataType.Cost)
                {
                    a.BaselineCost = 0;
                }
            }
        }

        /// <summary>
        /// Picks which baseline series the clearing helpers zero.
        /// </summary>
        private enum ResourceDataType
        {
            Work,

            Cost
        }

        /// <summary>
        /// The resource sheet is deleted only in AllTasks mode; otherwise resources are kept and
        /// only their fields and rates are cleared.
        /// </summary>
        private void SanitizeResources()
        {
            if (SanitizerSettings.DeleteResourceSheet && SanitizerSettings.SanitizationOption == OperationOption.AllTasks)
            {
                DeleteResourceSheet();
            }
            else
            {
                SanitizeResourceSheet();
            }
        }

        /// <summary>
        /// Deletes each resource in the active project, then each resource in every subproject's
        /// source project. Progress advances for null entries too, so the step count matches
        /// SetProgressKeeperMax.
        /// </summary>
        private void DeleteResourceSheet()
        {
            foreach (Resource r in _mspHelper.Application.ActiveProject.Resources)
            {
                if (r != null)
                {
                    r.Delete();
                }
                _progressKeeper.IncrementProgressValue(1, GetUpdatedProgressMessage());
            }

            foreach (Subproject sp in _mspHelper.Application.ActiveProject.Subprojects)
            {
                foreach (Resource r in sp.SourceProject.Resources)
                {
                    if (r != null)
                    {
                        r.Delete();
                    }
                    _progressKeeper.IncrementProgressValue(1, GetUpdatedProgressMessage());
                }
            }
        }

        /// <summary>
        /// Clears chosen resource fields, then optionally zeros cost rates for each resource in the
        /// master and in every subproject source.
        /// </summary>
        private void SanitizeResourceSheet()
        {
            SanitizeResourceFields();

            foreach (Resource r in _mspHelper.Application.ActiveProject.Resources)
            {
                if (r != null)
                {
                    if (_sanitizerSettings.ClearResourceCostRates)
                    {
                        ClearResourceCostRates(r);
                    }
                }

                _progressKeeper.IncrementProgressValue(1, GetUpdatedProgressMessage());
            }

            foreach (Subproject sp in _mspHelper.Application.ActiveProject.Subprojects)
            {
                foreach (Resource r in sp.SourceProject.Resources)
                {
                    if (r != null)
                    {
                        if (_sanitizerSettings.ClearResourceCostRates)
                        {
                            ClearResourceCostRates(r);
                        }
                    }

                    _progressKeeper.IncrementProgressValue(1, GetUpdatedProgressMessage());
                }
            }
        }

        /// <summary>
        /// Switches to a resource sheet only when at least one chosen field is a resource field,
        /// selects every row, and clears each writable field with the same flag and notes rules as
        /// SanitizeTaskFields. It switches back to a task view at the end.
        /// </summary>
        private void SanitizeResourceFields()
        {
            var resourceFields = SanitizerSettings.FieldsToSanitize.Where(f => MSPFieldHelper.GetFieldEntity(f) == MSPEntityType.Resource).ToList();

            if (resourceFields.Any())
            {
                SetViewForSanitization(false);

                _mspHelper.Application.ActiveProject.ShowAll(true);
                _mspHelper.Application.SelectSheet();

                foreach (var f in resourceFields)
                {
                    if (_mspHelper.Application.ActiveProject.IsFieldWritable(f, false))
                    {
                        var mspField = GetMSPField(f);

                        if (mspField != null)
                        {
                            if (mspField.DataType == MSPFieldDataType.Flag)
                            {
                                _mspHelper.Application.SetResourceFieldByID(f, "No", true, false, Missing.Value, Missing.Value);
                            }
                            else
                            {
                                //Notes are tricky, so need special handling
                                //https://productforums.google.com/forum/#!topic/project/ioMgp0i1_Wo for details
                                if (f == PjField.pjResourceNotes)
                                {
                                    _mspHelper.Application.SetResourceFieldByID(PjField.pjResourceSheetNotes, string.Empty, true, false, Missing.Value, Missing.Value);
                                }
                                else
                                {
                                    _mspHelper.Application.SetResourceFieldByID(f, string.Empty, true, false, Missing.Value, Missing.Value);
                                }
                            }
                        }
                    }

                    _progressKeeper.IncrementProgressValue(1, GetUpdatedProgressMessage());
                }

                SetViewForSanitization(true);
            }
        }

        /// <summary>
        /// Zeros standard rate and cost per use for work and material resources, and overtime only
        /// for work resources. Cost-type resources are left unchanged. Each cost rate table is
        /// reduced to a single zeroed entry: with 3 pay rates, pass 1 deletes entry 2 (3→2), pass 2
        /// deletes entry 2 again (2→1), and pass 3 zeros entry 1.
        /// </summary>
        private void ClearResourceCostRates(Resource r)
        {
            if (r != null)
            {
                if (r.Type != PjResourceTypes.pjResourceTypeCost)
                {
                    r.StandardRate = 0;
                    r.CostPerUse = 0;

                    if (r.Type == PjResourceTypes.pjResourceTypeWork)
                    {
                        r.OvertimeRate = 0;
                    }

                    foreach (CostRateTable crt in r.CostRateTables)
                    {
                        var numPayRates = crt.PayRates.Count;

                        for (int crtCtr = 1; crtCtr <= numPayRates; crtCtr++)
                        {
                            if (crt.PayRates.Count > 1)
                            {
                                // Pay rate indexes are 1-based, so entry 2 is the first rate after
                                // the initial one.
                                crt.PayRates[2].Delete();
                            }
                            else
                            {
                                crt.PayRates[1].StandardRate = 0;
                                crt.PayRates[1].CostPerUse = 0;

                                if (r.Type == PjResourceTypes.pjResourceTypeWork)
                                {
                                    crt.PayRates[1].OvertimeRate = 0;
                                }
                            }
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Zeros a resource's BaselineWork total, then its daily baseline work values.
        /// </summary>
        private void ClearBaselineWork(Resource r)
        {
            r.BaselineWork = 0;
            ClearBaselineResourceValues(r, ResourceDataType.Work);
        }

        /// <summary>
        /// Zeros a resource's BaselineCost total, then its daily baseline cost values.
        /// </summary>
        private void ClearBaselineCost(Resource r)
        {
            r.BaselineCost = 0;
            ClearBaselineResourceValues(r, ResourceDataType.Cost);
        }

        /// <summary>
        /// Zeros a resource's daily baseline work or cost across the project's baseline range. The
        /// project BaselineStart is parsed through its string form, and if it does not parse as a
        /// date, nothing is cleared.
        /// </summary>
        private static void ClearBaselineResourceValues(Resource r, ResourceDataType dataType)
        {
            DateTime dateTime = new DateTime();
            var pjResTimescaledData = PjResourceTimescaledData.pjResourceTimescaledBaselineWork;

            if (dataType == ResourceDataType.Work)
            {
                pjResTimescaledData = PjResourceTimescaledData.pjResourceTimescaledBaselineWork;
            }

            if (dataType == ResourceDataType.Cost)
            {
                pjResTimescaledData = PjResourceTimescaledData.pjResourceTimescaledBaselineCost;
            }

            if (DateTime.TryParse(r.ProjectObject().BaselineStart.ToString(), out dateTime))
            {
                var timescaleValues = r.TimeScaleData(dateTime, r.ProjectObject().BaselineFinish, pjResTimescaledData,
                    PjTimescaleUnit.pjTimescaleDays);

                foreach (TimeScaleValue value in timescaleValues)
                {
                    try
                    {
                        value.Value = 0;
                    }
                    catch (Exception e)
                    {
                    }
                }
            }
        }


        /// <summary>
        /// Runs the ten project-level cleanups in a fixed order, with one progress step after each;
        /// the count matches the +10 in SetProgressKeeperMax.
        /// </summary>
        private void SanitizeProjectItems()
        {
            SanitizeViews();
            _progressKeeper.IncrementProgressValue(1, GetUpdatedProgressMessage());

            SanitizeTaskTables();
            _progressKeeper.IncrementProgressValue(1, GetUpdatedProgressMessage());

            SanitizeResourceTables();
            _progressKeeper.IncrementProgressValue(1, GetUpdatedProgressMessage());

            SanitizeTaskFilters();
            _progressKeeper.IncrementProgressValue(1, GetUpdatedProgressMessage());

            SanitizeResourceFilters();
            _progressKeeper.IncrementProgressValue(1, GetUpdatedProgressMessage());

            SanitizeTaskGroups();
            _progressKeeper.IncrementProgressValue(1, GetUpdatedProgressMessage());

            SanitizeResourceGroups();
            _progressKeeper.IncrementProgressValue(1, GetUpdatedProgressMessage());

            SanitizeMacros();
            _progressKeeper.IncrementProgressValue(1, GetUpdatedProgressMessage());

            SanitizeSummaryProperties();
            _progressKeeper.IncrementProgressValue(1, GetUpdatedProgressMessage());

            SanitizeCustomProperties();
            _progressKeeper.IncrementProgressValue(1, GetUpdatedProgressMessage());
        }

        /// <summary>
        /// With DeleteAllViews on, the list is rebuilt from every non-built-in view. Each name is
        /// deleted once. If that throws, the method applies the Gantt Chart view with screen
        /// updating off and calculation on manual, then tries again. A second failure is ignored,
        /// and the settings are restored either way.
        /// </summary>
        private void SanitizeViews()
        {
            if (SanitizerSettings.DeleteAllViews)
            {
                SanitizerSettings.ViewsToSanitize.Clear();
                foreach (View v in _mspHelper.Application.ActiveProject.Views)
                {
                    if (!v.BuiltIn())
                    {
                        SanitizerSettings.ViewsToSanitize.Add(v.Name);
                    }
                }
            }

            // Iterates a copy, because each name is removed from the settings list as it is
            // handled. The list ends empty whether each delete succeeded or not.
            foreach (string s in SanitizerSettings.ViewsToSanitize.ToList())
            {
                try
                {
                    _mspHelper.Application.ActiveProject.Views[s].Delete();
                }
                catch (Exception e)
                {
                    var screenUpdating = _mspHelper.Application.ScreenUpdating;
                    var calculation = _mspHelper.Application.Calculation;
                    _mspHelper.Application.ScreenUpdating = false;
                    _mspHelper.Application.Calculation = PjCalculation.pjManual;
                    _mspHelper.Application.ViewApply("Gantt Chart");
                    try
                    {
                        _mspHelper.Application.ActiveProject.Views[s].Delete();
                    }
                    catch (Exception ex)
                    {
                    }

                    _mspHelper.Application.ScreenUpdating = screenUpdating;
                    _mspHelper.Application.Calculation = calculation;
                }

                SanitizerSettings.ViewsToSanitize.Remove(s);
            }
        }

        /// <summary>
        /// Same pattern as SanitizeViews for task tables. The retry follows applying the Entry
        /// table, and the list is emptied as it is processed.
        /// </summary>
        private void SanitizeTaskTables()
        {
            if (SanitizerSettings.DeleteAllTaskTables)
            {
                SanitizerSettings.TaskTablesToSanitize.Clear();
                foreach (Table t in _mspHelper.Application.ActiveProject.TaskTables)
                {
                    if (!t.BuiltIn())
                    {
                        SanitizerSettings.TaskTablesToSanitize.Add(t.Name);
                    }
                }
            }

            foreach (string s in SanitizerSettings.TaskTablesToSanitize.ToList())
            {
                try
                {
                    _mspHelper.Application.ActiveProject.TaskTables[s].Delete();
                }
                catch (Exception e)
                {
                    _mspHelper.Application.TableApply("Entry");

                    try
                    {
                        _mspHelper.Application.ActiveProject.TaskTables[s].Delete();
                    }
                    catch (Exception ex)
                    {
                    }
                }

                SanitizerSettings.TaskTablesToSanitize.Remove(s);
            }
        }

        /// <summary>
        /// Same pattern for resource tables, retrying after applying the Entry table.
        /// </summary>
        private void SanitizeResourceTables()
        {
            if (SanitizerSettings.DeleteAllResourceTables)
            {
                SanitizerSettings.ResourceTablesToSanitize.Clear();
                foreach (Table t in _mspHelper.Application.ActiveProject.ResourceTables)
                {
                    if (!t.BuiltIn())
                    {
                        SanitizerSettings.ResourceTablesToSanitize.Add(t.Name);
                    }
                }
            }

            foreach (string s in SanitizerSettings.ResourceTablesToSanitize.ToList())
            {
                try
                {
                    _mspHelper.Application.ActiveProject.ResourceTables[s].Delete();
                }
                catch (Exception e)
                {
                    _mspHelper.Application.TableApply("Entry");

                    try
                    {
                        _mspHelper.Application.ActiveProject.ResourceTables[s].Delete();
                    }
                    catch (Exception ex)
                    {
                    }
                }

                SanitizerSettings.ResourceTablesToSanitize.Remove(s);
            }
        }

        /// <summary>
        /// Same pattern for task filters, retrying after FilterClear removes the applied filter.
        /// </summary>
        private void SanitizeTaskFilters()
        {
            if (SanitizerSettings.DeleteAllTaskFilters)
            {
                SanitizerSettings.TaskFiltersToSanitize.Clear();
                foreach (Filter f in _mspHelper.Application.ActiveProject.TaskFilters)
                {
                    if (!f.BuiltIn())
                    {
                        SanitizerSettings.TaskFiltersToSanitize.Add(f.Name);
                    }
                }
            }

            foreach (string s in SanitizerSettings.TaskFiltersToSanitize.ToList())
            {
                try
                {
                    _mspHelper.Application.ActiveProject.TaskFilters[s].Delete();
                }
                catch (Exception e)
                {
                    _mspHelper.Application.FilterClear();

                    try
                    {
                        _mspHelper.Application.ActiveProject.TaskFilters[s].Delete();
                    }
                    catch (Exception ex)
                    {
                    }
                }

                SanitizerSettings.TaskFiltersToSanitize.Remove(s);
            }
        }

        /// <summary>
        /// Same pattern for resource filters, retrying after applying the All Resources filter.
        /// </summary>
        private void SanitizeResourceFilters()
        {
            if (SanitizerSettings.DeleteAllResourceFilters)
            {
                SanitizerSettings.ResourceFiltersToSanitize.Clear();
                foreach (Filter f in _mspHelper.Application.ActiveProject.ResourceFilters)
                {
                    if (!f.BuiltIn())
                    {
                        SanitizerSettings.ResourceFiltersToSanitize.Add(f.Name);
                    }
                }
            }

            foreach (string s in SanitizerSettings.ResourceFiltersToSanitize.ToList())
            {
                try
                {
                    _mspHelper.Application.ActiveProject.ResourceFilters[s].Delete();
                }
                catch (Exception e)
                {
                    _mspHelper.Application.FilterApply("All Resources");

                    try
                    {
                        _mspHelper.Application.ActiveProject.ResourceFilters[s].Delete();
                    }
                    catch (Exception ex)
                    {
                    }
                }

                SanitizerSettings.ResourceFiltersToSanitize.Remove(s);
            }
        }

        /// <summary>
        /// Same pattern for task groups, retrying after GroupClear.
        /// </summary>
        private void SanitizeTaskGroups()
        {
            if (SanitizerSettings.DeleteAllTaskGroups)
            {
                SanitizerSettings.TaskGroupsToSanitize.Clear();
                foreach (Group g in _mspHelper.Application.ActiveProject.TaskGroups)
                {
                    if (!g.BuiltIn())
                    {
                        SanitizerSettings.TaskGroupsToSanitize.Add(g.Name);
                    }
                }
            }

            foreach (string s in SanitizerSettings.TaskGroupsToSanitize.ToList())
            {
                try
                {
                    _mspHelper.Application.ActiveProject.TaskGroups[s].Delete();
                }
                catch (Exception e)
                {
                    _mspHelper.Application.GroupClear();

                    try
                    {
                        _mspHelper.Application.ActiveProject.TaskGroups[s].Delete();
                    }
                    catch (Exception ex)
                    {
                    }
                }

                SanitizerSettings.TaskGroupsToSanitize.Remove(s);
            }
        }

        /// <summary>
        /// Same pattern for resource groups, retrying after GroupClear.
        /// </summary>
        private void SanitizeResourceGroups()
        {
            if (SanitizerSettings.DeleteAllResourceGroups)
            {
                SanitizerSettings.ResourceGroupsToSanitize.Clear();
                foreach (Group g in _mspHelper.Application.ActiveProject.ResourceGroups)
                {
                    if (!g.BuiltIn())
                    {
                        SanitizerSettings.ResourceGroupsToSanitize.Add(g.Name);
                    }
                }
            }

            foreach (string s in SanitizerSettings.ResourceGroupsToSanitize.ToList())
            {
                try
                {
                    _mspHelper.Application.ActiveProject.ResourceGroups[s].Delete();
                }
                catch (Exception e)
                {
                    _mspHelper.Application.GroupClear();

                    try
                    {
                        _mspHelper.Application.ActiveProject.ResourceGroups[s].Delete();
                    }
                    catch (Exception ex)
                    {
                    }
                }

                SanitizerSettings.ResourceGroupsToSanitize.Remove(s);
            }
        }

        /// <summary>
        /// With DeleteAllMacros on, every macro name reported by Macros() is queued. Each deletion
        /// has no retry and no catch, so a failure propagates and ends the run as a Failure result.
        /// </summary>
        private void SanitizeMacros()
        {
            if (SanitizerSettings.DeleteAllMacros)
            {
                SanitizerSettings.MacrosToSanitize.Clear();
                foreach (string s in _mspHelper.Application.ActiveProject.Macros())
                {
                    SanitizerSettings.MacrosToSanitize.Add(s);
                }
            }

            foreach (string s in SanitizerSettings.MacrosToSanitize.ToList())
            {
                _mspHelper.Application.ActiveProject.DeleteMacro(s);
                SanitizerSettings.MacrosToSanitize.Remove(s);
            }
        }

        /// <summary>
        /// Matches each chosen name against the ProjectSummaryProperty enum names and blanks the
        /// matching property. Unmatched names are ignored. This list, unlike the others, is not
        /// emptied afterwards.
        /// </summary>
        private void SanitizeSummaryProperties()
        {
            foreach (string s in SanitizerSettings.SummaryPropertiesToSanitize)
            {
                // The Title option clears the Title document property, and the Subject option
                // clears the project Subject.
                if (s == ProjectSummaryProperty.Title.ToString())
                {
                    _mspHelper.Application.ActiveProject.SetBuiltInDocProperty(MSPBuiltInDocProp.Title, string.Empty);
                }

                if (s == ProjectSummaryProperty.Author.ToString())
                {
                    _mspHelper.Application.ActiveProject.Author = string.Empty;
                }

                if (s == ProjectSummaryProperty.Manager.ToString())
                {
                    _mspHelper.Application.ActiveProject.Manager = string.Empty;
                }

                if (s == ProjectSummaryProperty.Company.ToString())
                {
                    _mspHelper.Application.ActiveProject.Company = string.Empty;
                }

                if (s == ProjectSummaryProperty.Category.ToString())
                {
                    _mspHelper.Application.ActiveProject.SetBuiltInDocProperty(MSPBuiltInDocProp.Category, string.Empty);
                }

                if (s == ProjectSummaryProperty.Keywords.ToString())
                {
                    _mspHelper.Application.ActiveProject.Keywords = string.Empty;
                }

                if (s == ProjectSummaryProperty.Comments.ToString())
                {
                    _mspHelper.Application.ActiveProject.Comments = string.Empty;
                }

                if (s == ProjectSummaryProperty.Subject.ToString())
                {
                    _mspHelper.Application.ActiveProject.Subject = string.Empty;
                }

                // Listed for the user under its document property name, not the enum name.
                if (s == "Hyperlink base")
                {
                    _mspHelper.Application.ActiveProject.SetBuiltInDocProperty(MSPBuiltInDocProp.Hyperlink_base, string.Empty);
                }
            }
        }

        /// <summary>
        /// With DeleteAllCustomProperties on, the list is rebuilt from
        /// UnlinkedCustomPropertyNames(). Each name is deleted with no retry and then removed from
        /// the settings list.
        /// </summary>
        private void SanitizeCustomProperties()
        {
            if (SanitizerSettings.DeleteAllCustomProperties)
            {
                SanitizerSettings.CustomPropertiesToSanitize.Clear();
                foreach (string s in _mspHelper.Application.ActiveProject.UnlinkedCustomPropertyNames())
                {
                    SanitizerSettings.CustomPropertiesToSanitize.Add(s);
                }
            }

            foreach (string s in SanitizerSettings.CustomPropertiesToSanitize.ToList())
            {
                _mspHelper.Application.ActiveProject.DeleteCustomProperty(s);
                SanitizerSettings.CustomPropertiesToSanitize.Remove(s);
            }
        }

        /// <summary>
        /// Releases the task snapshots and disposes the settings object. The cast requires the
        /// settings to implement IDisposable, or it throws InvalidCastException.
        /// </summary>
        public void Dispose()
        {
            if (beginningTask != null)
            {
                beginningTask = null;
            }

            _savedTaskData.ForEach(rt => ((IDisposable)rt).Dispose());
            _savedTaskData.Clear();

            ((IDisposable)SanitizerSettings).Dispose();
        }
    }
}
