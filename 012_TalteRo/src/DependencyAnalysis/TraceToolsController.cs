/*
 * Runs trace analyses on Microsoft Project tasks picked by the user or remembered from the last
 * run, and returns a result code with a message. RunTraceAnalysis checks, in order, the log field
 * setting, the task list, the ten-task limit and field writability, and stops at the first
 * failure. It then optionally clears old log values and runs one TracePath per task. Settings act
 * as shared state: a successful run stores the first task's unique ID for the next repeat run, and
 * a blank trace log field may be replaced. The remaining public methods only read or switch
 * settings flags.
 */
using Exception = System.Exception;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.MultiProject;
using CyraVik.Common.Logging;
using CyraVik.WaitIndicator;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace TalteRo.DependencyAnalysis
{
    public partial class TraceToolsController : ITraceToolsController
    {

        private readonly ISSILogger _logger;
        private readonly ITraceToolsSettings _traceToolsSettings;
        private readonly IProgressCallback _progressIndicator;

        public TraceToolsController(ISSILogger logger, ITraceToolsSettings traceToolsSettings, IMSPHelper mspHelper, IProgressCallback progressIndicator)
        {
            _logger = logger;
            _traceToolsSettings = traceToolsSettings;
            _mspHelper = mspHelper;
            _progressIndicator = progressIndicator;
            // Progress is shown without a measured amount; RunPathAnalyses only updates its text
            // for each task.
            _progressIndicator.IsIndeterminate = true;
        }

        public TraceAnalysisResult RunTraceAnalysis(bool runLastRanTask = false)
        {
            // The wait cursor is reset in finally, so every early return and any exception
            // restores it.
            Cursor.Current = Cursors.WaitCursor;
            var result = new TraceAnalysisResult();

            try
            {                
                if (_traceToolsSettings.TraceLogField == null)
                {
                    result.AttemptResult = TraceAnalysisAttemptResult.TraceLogNullError;
                    result.Message = "Trace log field is not set. Please select a valid field in the " +
                        "BRASATEC Trace Tools form to run this analysis.";
                    return result;
                }

                var tList = GetAnalsisTaskList(runLastRanTask);
                if (!tList.Any())
                {
                    result.AttemptResult = TraceAnalysisAttemptResult.NullTasksSelectedError;
                    result.Message = "No valid tasks were selected for BRASATEC Trace Tools to run an analysis on.";
                    return result;
                }

                // Example: selecting 11 tasks stops here with no fields cleared and nothing
                // traced.
                if (tList.Count > 10)
                {
                    result.AttemptResult = TraceAnalysisAttemptResult.TooManyTasksSelectedError;
                    result.Message = "BRASATEC Trace Tools cannot analyze the paths of more than 10 tasks at a time.";
                    return result;
                }

                // Runs before any field is cleared, so a run that cannot write leaves prior log
                // values untouched; it may also set a default trace log field.
                if (!AreLogFieldWritable())
                {
                    result.AttemptResult = TraceAnalysisAttemptResult.FieldsNotWritableError;
                    result.Message = "BRASATEC Trace Tools was not able to write to the fields it needs to run. Make sure the trace log fields are not set to follow a formula.";
                    return result;
                }

                if (_traceToolsSettings.ClearPriorLogs)
                {
                    ClearLogFields();                    
                }

                result.TracePaths.AddRange(RunPathAnalyses(tList));
                result.AttemptResult = TraceAnalysisAttemptResult.Success;
                result.Message = "BRASATEC Trace Tools was able to run analysis successfully.";
                // Stored only after success, so a failed run keeps the previously remembered task
                // for runLastRanTask.
                _traceToolsSettings.LastRanTaskUID = _mspHelper.MultiProject.GetTaskUID(tList.First());
            }
            catch (Exception ex)
            {
                // Any exception thrown while checking, clearing or tracing ends up here; only its
                // message and stack trace are logged, and the caller gets OtherError.
                result.AttemptResult = TraceAnalysisAttemptResult.OtherError;
                result.Message = "BRASATEC Trace Tools encountered an error.";
                _logger.Log(ex.Message);
                _logger.Log(ex.StackTrace);
                return result;
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }

            return result;
        }

        private List<TracePath> RunPathAnalyses(List<Task> tList)
        {
            var paths = new List<TracePath>();
            foreach (var task in tList)
            {
                _progressIndicator.Text = $"Analyzing the {task.Name} path";

                // Each focus task gets its own TracePath, so results come back in the order the
                // tasks were listed.
                var tp = new TracePath(_logger, _traceToolsSettings, _mspHelper.MultiProject);

                tp.PathFocusTask = task;
                tp.RunPathAnalysis();
                paths.Add(tp);
            }
            return paths;
        }

        private void Timer_Tick(object sender, EventArgs e)
        {
        }

        private List<Task> GetAnalsisTaskList(bool runLastTask)
        {
            var tList = new List<Task>();

            if (runLastTask)
            {
                try
                {
                    // Looks up the remembered unique ID in the active project; if the lookup
                    // throws, the empty list makes the caller report that no tasks were selected.
                    var task = _mspHelper.Application.ActiveProject.Tasks.UniqueID[_traceToolsSettings.LastRanTaskUID];
                    tList.Add(task);
                }
                catch (Exception)
                {
                    return tList;
                }
            }
            else
            {
                tList = _mspHelper.Application.ActiveSelection.Tasks.ToArray().ToList();
            }

            return tList;
        }

        private bool AreLogFieldWritable()
        {
            // A trace log field without a name falls back to the Text10 task field, and the
            // setting keeps that replacement after the run.
            if (String.IsNullOrWhiteSpace(_traceToolsSettings.TraceLogField.Name))
            {
                _traceToolsSettings.TraceLogField = _mspHelper.Application.GetMSPField(PjField.pjTaskText10);
            }

            // With subprojects, each subproject's source project must be writable and the master
            // project itself is not checked; without them, only the active project is checked.
            if (_mspHelper.MultiProject.MSPSubProjects.Any())
            {
                foreach (Subproject sPrj in _mspHelper.Application.ActiveProject.Subprojects)
                {
                    if (!CanWriteToLogField(sPrj.SourceProject))
                    {
                        return false;
                    }
                }
            }
            else if (!CanWriteToLogField(_mspHelper.Application.ActiveProject))
            {
                return false;
            }            

            return true;
        }

        private bool CanWriteToLogField(Project prj)
        {
            if (!prj.IsFieldWritable(_traceToolsSettings.TraceLogField.FieldConstant, true))
            {
                return false;
            }

            // The driving slack field is optional and is checked only when it is set and not
            // marked null.
            if(_traceToolsSettings.DrivingSlackLogField != null && !_traceToolsSettings.DrivingSlackLogField.IsNull && 
                !prj.IsFieldWritable(_traceToolsSettings.DrivingSlackLogField.FieldConstant, true))
            {
                return false;
            }

            return true;
        }

        private void ClearLogFields()
        {
            // Blank rows in the task collection come back as null and are skipped.
            foreach(Task tsk in _mspHelper.Application.ActiveProject.Tasks)
            {
                if (tsk != null)
                {
                    // The value written depends on the field type: text becomes empty, a flag
                    // becomes No and a number becomes 0; fields of other types are left as they
                    // are.
                    if (_traceToolsSettings.TraceLogField.DataType == MSPFieldDataType.Text)
                    {
                        tsk.SetField2(_traceToolsSettings.TraceLogField.FieldConstant, String.Empty);
                    }

                    if (_traceToolsSettings.TraceLogField.DataType == MSPFieldDataType.Flag)
                    {
                        tsk.SetField2(_traceToolsSettings.TraceLogField.FieldConstant, "No");
                    }

                    if(_traceToolsSettings.DrivingSlackLogField != null && !_traceToolsSettings.DrivingSlackLogField.IsNull)
                    {
                        if (_traceToolsSettings.DrivingSlackLogField.DataType == MSPFieldDataType.Number)
                        {
                            tsk.SetField2(_traceToolsSettings.DrivingSlackLogField.FieldConstant, 0.ToString());
                        }

                        if (_traceToolsSettings.DrivingSlackLogField.DataType == MSPFieldDataType.Text)
                        {
                            tsk.SetField2(_traceToolsSettings.DrivingSlackLogField.FieldConstant, String.Empty);
                        }

                    }
                }
            }
        }

        public void TurnOffNearPaths()
        {
            // Turns off the secondary path, the tertiary path and the all-dependencies option
            // together.
            _traceToolsSettings.TertiaryPathSettings.GetPath = false ;
            _traceToolsSettings.SecondaryPathSettings.GetPath = false ;
            _traceToolsSettings.GetAllDependencies = false ;
        }

        public bool HasUserUsedTraceTools()
        {
            if(!_traceToolsSettings.HasUsedTraceTools)
            {
                return false;
            }

            return true;
        }

        public void SetHasUsedTraceToolsToTrue()
        {
            _traceToolsSettings.HasUsedTraceTools = true;
        }
    }
}
