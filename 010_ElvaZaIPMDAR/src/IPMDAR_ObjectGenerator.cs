/*
 * Converts Microsoft Project interop objects (the project, calendars, tasks, dependencies,
 * resources and assignments) into IPMDAR record objects, one record per call. A settings object
 * tells each method which Project fields hold which exported values. It also supplies the
 * cross-reference tables that map field text to enum values, the duration unit, and the flags that
 * switch work and cost figures on or off. Most Create methods return null for a null source object
 * and take the record ID from the caller. Durations arrive from Project in minutes and are
 * converted to the configured unit through one shared helper. Task and resource IDs fall back to
 * the multi-project helper when no configured field supplies them.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using Microsoft.Office.Interop.MSProject;

using MSProjectUtilities;
using MSProjectUtilities.MultiProject;

using ElvaZa.IPMDAR.Settings;
using ElvaZa.IPMDAR.Enums;

using CyraVik.Common.TextServices;

namespace ElvaZa.IPMDAR
{
    public partial class IPMDAR_ObjectGenerator : I_IPMDAR_ObjectGenerator, I_IPMDAR_CalendarExceptionObjectGenerator
    {
        #region Constructor

        /// <summary>
        /// Read afresh on every call, so a settings change affects all records built afterwards;
        /// nothing is cached from it.
        /// </summary>
        private readonly I_IPMDAR_Settings _ipmdarSettings;
        /// <summary>
        /// Only its InstalledVersion is read here, for the export-side version in the metadata
        /// record.
        /// </summary>
        private readonly CyraVik.Common.IAldeTix _ssiApp;
        /// <summary>
        /// Calendar exceptions are built by this separate generator; this class implements the same
        /// interface only by forwarding to it.
        /// </summary>
        private readonly I_IPMDAR_CalendarExceptionObjectGenerator _calExceptionObjectGenerator;
        /// <summary>
        /// Supplies task and resource unique IDs that GetTaskUID and GetResourceUID fall back to.
        /// </summary>
        private readonly IMSPIntegratedProjectHelper _multiProjectHelper;
        /// <summary>
        /// Taken from the IMSPApp once in the constructor; its Name and Version fill the data-side
        /// software metadata.
        /// </summary>
        private readonly Microsoft.Office.Interop.MSProject.Application _prjApp;

        public IPMDAR_ObjectGenerator(IMSPApp mspApp, I_IPMDAR_Settings ipmdarSettings, IMSPIntegratedProjectHelper multiProjectHelper,
            CyraVik.Common.IAldeTix ssiApp, I_IPMDAR_CalendarExceptionObjectGenerator calExceptionObjectGenerator)
        {
            _prjApp = mspApp.Application;
            _ipmdarSettings = ipmdarSettings;
            _multiProjectHelper = multiProjectHelper;
            _ssiApp = ssiApp;
            _calExceptionObjectGenerator = calExceptionObjectGenerator;
        }

        #endregion Constructor

        #region I_IPMDAR_ObjectGenerator Implementation

        /// <summary>
        /// Data-side name and version come from the running Project application and the export-side
        /// version comes from _ssiApp; every other value is a fixed literal.
        /// </summary>
        public IPMDAR_SourceSoftwareMetadata CreateSourceSoftwareMetadataObj()
        {
            return new IPMDAR_SourceSoftwareMetadata()
            {
                Data_SoftwareName = _prjApp.Name,
                Data_SoftwareVersion = _prjApp.Version,
                Data_SoftwareCompanyName = "Microsoft Corporation",
                Export_SoftwareName = @"Scheduler Add-in",
                Export_SoftwareVersion = _ssiApp.InstalledVersion,
                Export_SoftwareCompanyName = "Example Software Company",
                Export_SoftwareComments = @"Scheduler Add-in is the most complete toolset evercreated to help Project Managers and Master Schedulers build and analyze Microsoft Project Schedules. For more information visit https://scheduleraddin.example"
            };
        }

        /// <summary>
        /// Start and finish come from the project summary task. The status date falls back to the
        /// project's current date when no status date is set, so it is never left empty.
        /// </summary>
        public IPMDAR_ProjectScheduleData CreateProjectScheduleDataObj(Project prj)
        {
            IPMDAR_ProjectScheduleData toReturn = new IPMDAR_ProjectScheduleData();

            toReturn.CurrentStartDate = prj.ProjectSummaryTask.Start;
            toReturn.CurrentFinishDate = prj.ProjectSummaryTask.Finish;
            toReturn.StatusDate = (prj.HasStatusDate()) ? prj.StatusDate : prj.CurrentDate;
            // Baseline and actual dates are nullable and left null when the project has no such
            // date, instead of carrying whatever placeholder Project reports.
            toReturn.BaselineStartDate = (prj.HasBaselineStart()) ? (DateTime?)prj.BaselineStart : null;
            toReturn.BaselineFinishDate = (prj.HasBaselineFinish()) ? (DateTime?)prj.BaselineFinish : null;
            toReturn.ActualStartDate = (prj.HasActualStart()) ? (DateTime?)prj.ActualStart : null;
            toReturn.ActualFinishDate = (prj.HasActualFinish()) ? (DateTime?)prj.ActualFinish : null;
            // This is the same setting GetMSDurTypeFromIPMDARDurUnit reads, so the declared unit
            // matches the unit of every duration converted in the task and relationship records.
            toReturn.DurationUnitsID = _ipmdarSettings.TaskFieldData.DurationUnit;

            return toReturn;
        }

        /// <summary>
        /// The value is whatever the project's built-in document property holds; customFieldID is
        /// passed through unchanged.
        /// </summary>
        public IPMDAR_ProjectCustomFieldValue CreateProjectCustomFieldValue(Project prj, IPMDARCustomFieldID customFieldID, MSPBuiltInDocProp field)
        {
            return new IPMDAR_ProjectCustomFieldValue()
            {
                CustomFieldID = customFieldID,
                Value = prj.GetBuiltInDocProperty(field)
            };
        }

        /// <summary>
        /// A null calendar yields null. The GUID becomes the calendar ID that workshift, task
        /// schedule and relationship records refer to.
        /// </summary>
        public IPMDAR_Calendar CreateIPMDARCalendarObj(Calendar c)
        {
            IPMDAR_Calendar toReturn = null;

            if (c != null)
            {
                toReturn = new IPMDAR_Calendar()
                {
                    ID = c.Guid,
                    Name = c.Name
                };
            }

            return toReturn;
        }

        /// <summary>
        /// Ordinal 0 is the calendar's own base week, and work weeks follow from 1, because the
        /// interop WorkWeeks collection is 1-based. A calendar with two work weeks gives three
        /// records, with ordinals 0, 1 and 2.
        /// </summary>
        public IPMDAR_CalendarWorkshift[] CreateCalendarWorkshiftObjs(Calendar c)
        {
            List<IPMDAR_CalendarWorkshift> toReturn = new List<IPMDAR_CalendarWorkshift>();

            toReturn.Add(CreateCalendarWorkshiftObj(c, 0));

            for (int i = 1; i <= c.WorkWeeks.Count; i++)
            {
                // Each work week is passed as its own object, so these records take CalendarID
                // from the work week object's Guid rather than from the calendar's.
                toReturn.Add(CreateCalendarWorkshiftObj(c.WorkWeeks[i], i));
            }

            return toReturn.ToArray();
        }

        /// <summary>
        /// The parameter is dynamic so that a Calendar and a WorkWeek can go through the same code,
        /// with Guid and WeekDays resolved at run time. A missing member throws at run time, not at
        /// compile time.
        /// </summary>
        private IPMDAR_CalendarWorkshift CreateCalendarWorkshiftObj(dynamic calendarObj, int ordinal)
        {
            IPMDAR_CalendarWorkshift toReturn = null;

            if (calendarObj != null)
            {
                // Every day starts as null, and only working days are filled in below. A
                // non-working day therefore stays null rather than showing zero hours.
                toReturn = new IPMDAR_CalendarWorkshift()
                {
                    Ordinal = ordinal,
                    CalendarID = calendarObj.Guid,
                    SundayWorkHours = null,
                    MondayWorkHours = null,
                    TuesdayWorkHours = null,
                    WednesdayWorkHours = null,
                    ThursdayWorkHours = null,
                    FridayWorkHours = null,
                    SaturdayWorkHours = null
                };

                // WeekDays is indexed 1 to 7 with 1 as Sunday, which is the order the switch cases
                // follow.
                for (int i = 1; i < 8; i++)
                {
                    WeekDay wd = calendarObj.WeekDays[i];
                    // Non-working days are skipped, so their hours remain null.
                    if (wd.Working)
                    {
                        switch (i)
                        {
                            case (1):
                                toReturn.SundayWorkHours = MSPCalendarUtilities.GetWeekDayWorkHours(wd);
                                break;
                            case (2):
                                toReturn.MondayWorkHours = MSPCalendarUtilities.GetWeekDayWorkHours(wd);
                                break;
                            case (3):
                                toReturn.TuesdayWorkHours = MSPCalendarUtilities.GetWeekDayWorkHours(wd);
                                break;
                            case (4):
                                toReturn.WednesdayWorkHours = MSPCalendarUtilities.GetWeekDayWorkHours(wd);
                                break;
                            case (5):
                                toReturn.ThursdayWorkHours = MSPCalendarUtilities.GetWeekDayWorkHours(wd);
                                break;
                            case (6):
                                toReturn.FridayWorkHours = MSPCalendarUtilities.GetWeekDayWorkHours(wd);
                                break;
                            case (7):
                                toReturn.SaturdayWorkHours = MSPCalendarUtilities.GetWeekDayWorkHours(wd);
                                break;
                        }
                    }
                }
            }

            return toReturn;
        }

        /// <summary>
        /// Forwards unchanged to the injected exception generator.
        /// </summary>
        public IPMDAR_CalendarException[] CreateCalendarExceptionObjs(Calendar c)
        {
            return _calExceptionObjectGenerator.CreateCalendarExceptionObjs(c);
        }

        /// <summary>
        /// A null task yields null. Every other field is read from the Project field the settings
        /// name for it.
        /// </summary>
        public IPMDAR_Task CreateTaskObj(Task t, string taskID)
        {
            IPMDAR_Task toReturn = null;

            if (t != null)
            {
                toReturn = new IPMDAR_Task { ID = taskID };

                // The name is trimmed, and then each run of whitespace is collapsed to its first
                // character. For example, "  Build   wing\t A " becomes "Build wing\tA": the tab
                // survives as the first of its run, and the space after it is dropped.
                string taskName = t.GetField(_ipmdarSettings.TaskFieldData.TaskNameField);
                taskName = taskName.Trim();
                taskName = NormalizeWhiteSpaces(taskName);

                toReturn.Name = taskName;

                // Summary takes precedence. A task becomes a milestone only when it is not a
                // summary, and anything else is an activity.
                if (t.Summary == true)
                {
                    toReturn.TaskTypeID = IPMDARTaskType.SUMMARY;
                }
                else
                {
                    if (t.Milestone == true && t.Summary == false)
                    {
                        toReturn.TaskTypeID = IPMDARTaskType.MILESTONE;
                    }
                    else
                    {
                        toReturn.TaskTypeID = IPMDARTaskType.ACTIVITY;
                    }
                }

                // Subtype and planning level come from looking up the configured field's text in
                // cross-reference tables. Both lookups use TaskSubTypeEvaluationCondition.
                toReturn.TaskSubtypeID = _ipmdarSettings.TaskSubTypeCrossReferences.Search(IPMDAR_Helper.GetFieldData(t, _ipmdarSettings.TaskFieldData.TaskSubtypeField), _ipmdarSettings.TaskFieldData.TaskSubTypeEvaluationCondition);
                toReturn.TaskPlanningLevelID = _ipmdarSettings.TaskPlanningLevelIDCrossReferences.Search(IPMDAR_Helper.GetFieldData(t, _ipmdarSettings.TaskFieldData.TaskPlanningLevelIdField), _ipmdarSettings.TaskFieldData.TaskSubTypeEvaluationCondition);

                // An activity with no matched planning level defaults to ACTIVITY. Summaries and
                // milestones keep null when nothing matches.
                if (toReturn.TaskTypeID == IPMDARTaskType.ACTIVITY)
                {
                    if (!toReturn.TaskPlanningLevelID.HasValue)
                        toReturn.TaskPlanningLevelID = TaskPlanningLevelID.ACTIVITY;
                }

                // These references are copied as raw field text, with no lookup.
                toReturn.WBSElementID = IPMDAR_Helper.GetFieldData(t, _ipmdarSettings.TaskFieldData.WBSField);
                toReturn.OBSElementID = IPMDAR_Helper.GetFieldData(t, _ipmdarSettings.TaskFieldData.OBSField);
                toReturn.ControlAccountID = IPMDAR_Helper.GetFieldData(t, _ipmdarSettings.TaskFieldData.ControlAccountField);
                toReturn.WorkPackageID = IPMDAR_Helper.GetFieldData(t, _ipmdarSettings.TaskFieldData.WorkPackageField);
                toReturn.IMPElementID = IPMDAR_Helper.GetFieldData(t, _ipmdarSettings.TaskFieldData.IMPIdField);
                toReturn.SOWReference = IPMDAR_Helper.GetFieldData(t, _ipmdarSettings.TaskFieldData.SOWReferenceField);
                toReturn.SubcontractorReference = IPMDAR_Helper.GetFieldData(t, _ipmdarSettings.TaskFieldData.SubcontractorRefField);
                // The earned value technique lookup uses MUST_HAVE_ANY_VALUE instead of a
                // configured condition.
                toReturn.EarnedValueTechniqueID = _ipmdarSettings.EarnedValueTechniqueCrossReferences.Search(IPMDAR_Helper.GetFieldData(t, _ipmdarSettings.TaskFieldData.EarnedValueTechniqueIdField), CyraVik.Common.TextServices.PositiveStringEvaluationCondition.MUST_HAVE_ANY_VALUE);

                // Free-text technique is read only for OTHER_DISCRETE or FIXED_X_Y; for any other
                // technique it stays at its default.
                if (toReturn.EarnedValueTechniqueID == EarnedValueTechnique.OTHER_DISCRETE || toReturn.EarnedValueTechniqueID == EarnedValueTechnique.FIXED_X_Y)
                {
                    toReturn.OtherEarnedValueTechnique = IPMDAR_Helper.GetFieldData(t, _ipmdarSettings.TaskFieldData.OtherEarnedValueTechniqueField);
                }

                toReturn.SourceSubprojectReference = IPMDAR_Helper.GetFieldData(t, _ipmdarSettings.TaskFieldData.SourceSubprojectRefField);
                toReturn.SourceTaskReference = IPMDAR_Helper.GetFieldData(t, _ipmdarSettings.TaskFieldData.SourceTaskRefField);
                toReturn.Comments = IPMDAR_Helper.GetFieldData(t, _ipmdarSettings.TaskFieldData.CommentsField);
            }

            return toReturn;
        }

        /// <summary>
        /// Works in place on a character copy in a single pass. dst never passes src, so writes
        /// never overwrite characters not yet read. The first character of each whitespace run is
        /// kept as it is rather than turned into a space, and empty input returns an empty string.
        /// </summary>
        private string NormalizeWhiteSpaces(string input)
        {
            int len = input.Length,
            src = 0,
            dst = 0;

            char[] src_copy = input.ToCharArray();

            bool prevWasWhiteSpace = false;

            while (src < len)
            {
                char ch = src_copy[src];

                switch (ch)
                {
                    // The cases cover the Unicode space separators, the line and paragraph
                    // separators, and the control whitespace characters from tab through carriage
                    // return plus next line.
                    case '\u0020':
                    case '\u00A0':
                    case '\u1680':
                    case '\u2000':
                    case '\u2001':
                    case '\u2002':
                    case '\u2003':
                    case '\u2004':
                    case '\u2005':
                    case '\u2006':
                    case '\u2007':
                    case '\u2008':
                    case '\u2009':
                    case '\u200A':
                    case '\u202F':
                    case '\u205F':
                    case '\u3000':
                    case '\u2028':
                    case '\u2029':
                    case '\u0009':
                    case '\u000A':
                    case '\u000B':
                    case '\u000C':
                    case '\u000D':
                    case '\u0085':
                        // Only the first whitespace character of a run is written; later ones
                        // advance src without advancing dst.
                        if (!prevWasWhiteSpace)
                        {
                            src_copy[dst++] = ch;
                            prevWasWhiteSpace = true;
                        }
                        break;
                    default:
                        prevWasWhiteSpace = false;
                        src_copy[dst++] = ch;
                        break;
                }
                src++;
            }

            // dst is the length of the compacted text, so the unused tail of the array is ignored.
            return new string(src_copy, 0, dst);
        }

        /// <summary>
        /// A null task yields null. Every duration is converted from Project's minutes into the
        /// configured unit, using the task's own project.
        /// </summary>
        public IPMDAR_TaskScheduleDataRecord CreateTaskScheduleDataObj(Task t, string taskID)
        {
            IPMDAR_TaskScheduleDataRecord toReturn = null;
            if (t == null) return toReturn;

            // The project is needed by each duration conversion below.
            Project prj = t.ProjectObject();

            // CalendarID is the task calendar's GUID, matching the IDs of the calendar records.
            // The critical and driving path flags are read from the configured fields through the
            // helper.
            toReturn = new IPMDAR_TaskScheduleDataRecord()
            {
                TaskID = taskID,
                CalendarID = t.TaskCalendar().Guid,
                CurrentDuration = MSPDurationUtilities.ConvertMinutesToPrjDuration(t.ScheduledDuration, GetMSDurTypeFromIPMDARDurUnit(), prj),
                CurrentStartDate = t.Start,
                CurrentFinishDate = t.Finish,
                EarlyStartDate = t.EarlyStart,
                EarlyFinishDate = t.EarlyFinish,
                LateStartDate = t.LateStart,
                LateFinishDate = t.LateFinish,
                FreeFloatDuration = MSPDurationUtilities.ConvertMinutesToPrjDuration(t.FreeSlack, GetMSDurTypeFromIPMDARDurUnit(), prj),
                TotalFloatDuration = MSPDurationUtilities.ConvertMinutesToPrjDuration(t.TotalSlack, GetMSDurTypeFromIPMDARDurUnit(), prj),
                OnCriticalPath = IPMDAR_Helper.TaskIsOnPath(t, _ipmdarSettings.TaskFieldData.CriticalPathField),
                OnDrivingPath = IPMDAR_Helper.TaskIsOnPath(t, _ipmdarSettings.TaskFieldData.DrivingPathField)
            };

            // Baseline dates, duration and the start and finish variances are filled only when the
            // task has a baseline. Without one, the variance durations are not assigned here.
            if (t.HasBaseline())
            {
                toReturn.BaselineStartDate = t.BaselineStart;
                toReturn.BaselineFinishDate = t.BaselineFinish;
                toReturn.BaselineDuration = MSPDurationUtilities.ConvertMinutesToPrjDuration(t.BaselineDuration, GetMSDurTypeFromIPMDARDurUnit(), prj);
                toReturn.StartVarianceDuration = MSPDurationUtilities.ConvertMinutesToPrjDuration(t.StartVariance, GetMSDurTypeFromIPMDARDurUnit(), prj);
                toReturn.FinishVarianceDuration = MSPDurationUtilities.ConvertMinutesToPrjDuration(t.FinishVariance, GetMSDurTypeFromIPMDARDurUnit(), prj);
            }
            else
            {
                toReturn.BaselineStartDate = null;
                toReturn.BaselineFinishDate = null;
                toReturn.BaselineDuration = null;
            }

            // Project stores percent complete as 0 to 100, so 45 becomes 0.45.
            toReturn.CalculatedPercentComplete = t.PercentComplete / 100d;

            // The optional assessed percent field has "%" stripped, is parsed, divided by 100 and
            // clamped to the range 0 to 1. For example, "120%" gives 1.2 and then 1, and "37.5"
            // gives 0.375. Text that double.Parse rejects, which depends on the current culture,
            // throws and is caught, so PhysicalPercentComplete stays unset.
            if (_ipmdarSettings.TaskFieldData.AssessedPercentCompleteField.HasValue)
            {
                string initial = IPMDAR_Helper.GetFieldData(t, _ipmdarSettings.TaskFieldData.AssessedPercentCompleteField).Replace("%", string.Empty);

                try
                {
                    double assessPctCompDec = (double.Parse(initial)) / 100;

                    if (assessPctCompDec > 1) assessPctCompDec = 1;
                    if (assessPctCompDec < 0) assessPctCompDec = 0;

                    toReturn.PhysicalPercentComplete = assessPctCompDec;
                }
                catch { }
            }

            // Remaining duration is converted in the same unit as the other durations.
            toReturn.RemainingDuration = MSPDurationUtilities.ConvertMinutesToPrjDuration(t.RemainingDuration, GetMSDurTypeFromIPMDARDurUnit(), prj);

            // Actual dates are null unless Project reports one.
            if (t.HasActualStart())
            {
                toReturn.ActualStartDate = t.ActualStart;
            }
            else
            {
                toReturn.ActualStartDate = null;
            }

            if (t.HasActualFinish())
            {
                toReturn.ActualFinishDate = t.ActualFinish;
            }
            else
            {
                toReturn.ActualFinishDate = null;
            }

            return toReturn;
        }

        /// <summary>
        /// Only DAYS maps to Days; every other configured unit yields Hours.
        /// </summary>
        private MSPDurationType GetMSDurTypeFromIPMDARDurUnit()
        {
            MSPDurationType toReturn = MSPDurationType.Hours;

            if (_ipmdarSettings.TaskFieldData.DurationUnit == IPMDARDurationUnit.DAYS)
                toReturn = MSPDurationType.Days;

            return toReturn;
        }

        /// <summary>
        /// The value is the task field's text, as returned by the helper.
        /// </summary>
        public IPMDAR_TaskCustomFieldValue CreateTaskCustomFieldValue(Task t, string taskID, IPMDARCustomFieldID customFieldID, PjField field)
        {
            return new IPMDAR_TaskCustomFieldValue()
            {
                CustomFieldID = customFieldID,
                TaskID = taskID,
                Value = IPMDAR_Helper.GetFieldData(t, field)
            };
        }

        /// <summary>
        /// As soon as possible yields no record at all, as does a null task. Each other listed
        /// constraint maps to its IPMDAR type, and a value not listed leaves ConstraintTypeID at
        /// its default. The date is copied only when the task has a constraint date.
        /// </summary>
        public IPMDAR_TaskConstraint CreateTaskConstraintObj(Task t, string taskID)
        {
            if (t == null)
            {
                return null;
            }
            PjConstraint constraintType = (PjConstraint)t.ConstraintType;
            if (constraintType == PjConstraint.pjASAP)
            {
                return null;
            }

            var toReturn = new IPMDAR_TaskConstraint()
            {
                TaskID = taskID,
                OtherConstraintType = null
            };
            switch (constraintType)
            {
                case (PjConstraint.pjALAP):
                    toReturn.ConstraintTypeID = TaskConstraintType.AS_LATE_AS_POSSIBLE;
                    break;

                case (PjConstraint.pjFNET):
                    toReturn.ConstraintTypeID = TaskConstraintType.FINISH_NO_EARLIER_THAN;
                    break;

                case (PjConstraint.pjFNLT):
                    toReturn.ConstraintTypeID = TaskConstraintType.FINISH_NO_LATER_THAN;
                    break;

                case (PjConstraint.pjMFO):
                    toReturn.ConstraintTypeID = TaskConstraintType.MUST_FINISH_ON;
                    break;

                case (PjConstraint.pjMSO):
                    toReturn.ConstraintTypeID = TaskConstraintType.MUST_START_ON;
                    break;

                case (PjConstraint.pjSNET):
                    toReturn.ConstraintTypeID = TaskConstraintType.START_NO_EARLIER_THAN;
                    break;

                case (PjConstraint.pjSNLT):
                    toReturn.ConstraintTypeID = TaskConstraintType.START_NO_LATER_THAN;
                    break;
            }

            if (t.HasDate(PjField.pjTaskConstraintDate))
                toReturn.ConstraintDate = t.ConstraintDate;

            return toReturn;
        }

        /// <summary>
        /// For any non-null task, always builds a DEADLINE record dated with the task's Deadline
        /// value.
        /// </summary>
        public IPMDAR_TaskConstraint CreateTaskConstraintDeadlineObj(Task t, string taskID)
        {
            if (t == null)
            {
                return null;
            }
            return new IPMDAR_TaskConstraint()
            {
                TaskID = taskID,
                ConstraintTypeID = TaskConstraintType.DEADLINE,
                OtherConstraintType = null,
                ConstraintDate = t.Deadline
            };
        }

        /// <summary>
        /// Builds a leveling-delay record whose date is the task's Start.
        /// </summary>
        public IPMDAR_TaskConstraint CreateTaskConstraintLevelingDelayObj(Task t, string taskID)
        {
            if (t == null)
            {
                return null;
            }
            return new IPMDAR_TaskConstraint()
            {
                TaskID = taskID,
                ConstraintTypeID = TaskConstraintType.RESOURCE_LEVELING_START_DELAY,
                OtherConstraintType = null,
                ConstraintDate = t.Start
            };
        }

        /// <summary>
        /// The predecessor ID comes from GetTaskUID, so it follows the same ID scheme as task
        /// records, while the successor ID comes from the caller. The lag calendar is the successor
        /// task's calendar (tDep.To). A link type not listed leaves RelationshipTypeID at its
        /// default.
        /// </summary>
        public IPMDAR_TaskRelationship CreateTaskRelationshipObj(Task predSourceTask, string successorTaskID, TaskDependency tDep)
        {
            IPMDAR_TaskRelationship toReturn = null;

            if (tDep != null)
            {
                toReturn = new IPMDAR_TaskRelationship()
                {
                    PredecessorTaskID = GetTaskUID(predSourceTask),
                    SuccessorTaskID = successorTaskID,
                    LagDuration = null,
                    LagCalendarID = tDep.To.TaskCalendar().Guid
                };

                switch (tDep.Type)
                {
                    case PjTaskLinkType.pjFinishToFinish:
                        toReturn.RelationshipTypeID = TaskRelationhipType.FINISH_TO_FINISH;
                        break;

                    case PjTaskLinkType.pjFinishToStart:
                        toReturn.RelationshipTypeID = TaskRelationhipType.FINISH_TO_START;
                        break;

                    case PjTaskLinkType.pjStartToFinish:
                        toReturn.RelationshipTypeID = TaskRelationhipType.START_TO_FINISH;
                        break;

                    case PjTaskLinkType.pjStartToStart:
                        toReturn.RelationshipTypeID = TaskRelationhipType.START_TO_START;
                        break;
                }

                //Only specify a lag duration if there is a lag
                if (tDep.Lag != 0)
                {
                    // Lag is in minutes and is converted with the dependency's parent project. The
                    // last argument tells the converter whether the lag is elapsed time or working
                    // time.
                    Project prj = tDep.Parent.ProjectObject();

                    if (tDep.IsLagElapsed())
                    {
                        toReturn.LagDuration = MSPDurationUtilities.ConvertMinutesToPrjDuration(tDep.Lag, GetMSDurTypeFromIPMDARDurUnit(), prj, true);
                    }
                    else
                    {
                        toReturn.LagDuration = MSPDurationUtilities.ConvertMinutesToPrjDuration(tDep.Lag, GetMSDurTypeFromIPMDARDurUnit(), prj, false);
                    }
                }
            }

            return toReturn;
        }

        /// <summary>
        /// Top-level tasks (outline level 1) get a null parent. Deeper tasks take their outline
        /// parent's ID from GetTaskUID, so the parent reference matches how task IDs are formed.
        /// </summary>
        public IPMDAR_TaskOutlineNode CreateTaskOutlineNodeObj(Task t, string taskID)
        {
            IPMDAR_TaskOutlineNode toReturn = null;

            if (t != null)
            {
                toReturn = new IPMDAR_TaskOutlineNode
                {
                    Level = t.OutlineLevel,
                    TaskID = taskID,
                    ParentTaskID = (t.OutlineLevel > 1) ? GetTaskUID(t.OutlineParent) : null
                };
            }

            return toReturn;
        }

        /// <summary>
        /// Work, material and cost resources map to labor, material and other direct costs. Any
        /// other type leaves ElementOfCostID at its default.
        /// </summary>
        public IPMDAR_Resource CreateResourcesObj(Resource r, string resourceID)
        {
            IPMDAR_Resource toReturn = null;

            if (r != null)
            {
                toReturn = new IPMDAR_Resource()
                {
                    ID = resourceID,
                    Name = r.Name
                };

                switch (r.Type)
                {
                    case (PjResourceTypes.pjResourceTypeWork):
                        toReturn.ElementOfCostID = ElementOfCost.LABOR;
                        break;

                    case (PjResourceTypes.pjResourceTypeMaterial):
                        toReturn.ElementOfCostID = ElementOfCost.MATERIAL;
                        break;

                    case (PjResourceTypes.pjResourceTypeCost):
                        toReturn.ElementOfCostID = ElementOfCost.OTHER_DIRECT_COSTS;
                        break;
                }
            }

            return toReturn;
        }

        /// <summary>
        /// The value is the resource field's text, as returned by the helper.
        /// </summary>
        public IPMDAR_ResourceCustomFieldValue CreateResourceCustomFieldValue(
            Resource r, string resourceID, IPMDARCustomFieldID customFieldID, PjField field)
        {
            return new IPMDAR_ResourceCustomFieldValue()
            {
                CustomFieldID = customFieldID,
                ResourceID = resourceID,
                Value = IPMDAR_Helper.GetFieldData(r, field)
            };
        }

        /// <summary>
        /// Each of the six measures is filled only when its settings flag is on and Project's value
        /// is positive; otherwise it is null. Hours are skipped for cost resources, and
        /// GetWorkValue also returns null for material resources, so only work resources get hours.
        /// Dollars apply to every resource type. Physical percent complete is always null.
        /// </summary>
        public IPMDAR_ResourceAssignment CreateResourcesAssignmentObj(Assignment a, string taskID)
        {
            IPMDAR_ResourceAssignment toReturn = null;

            if (a != null)
            {
                toReturn = new IPMDAR_ResourceAssignment()
                {
                    ResourceID = GetResourceUID(a.Resource),
                    TaskID = taskID
                };

                // Baseline work in minutes becomes hours; for example, 2400 minutes gives 40.
                if (_ipmdarSettings.ResourceFieldData.IncludeBaselineWork
                    && (a.ResourceType != PjResourceTypes.pjResourceTypeCost)
                    && (a.BaselineWork > 0))
                {
                    toReturn.Budget_AtCompletion_Hours = GetWorkValue(a, a.BaselineWork);
                }
                else
                {
                    toReturn.Budget_AtCompletion_Hours = null;
                }

                if (_ipmdarSettings.ResourceFieldData.IncludeRemainingWork
                    && (a.ResourceType != PjResourceTypes.pjResourceTypeCost)
                    && (a.RemainingWork > 0))
                {
                    toReturn.Estimate_ToComplete_Hours = GetWorkValue(a, a.RemainingWork);
                }
                else
                {
                    toReturn.Estimate_ToComplete_Hours = null;
                }

                if (_ipmdarSettings.ResourceFieldData.IncludeActualWork
                    && (a.ResourceType != PjResourceTypes.pjResourceTypeCost)
                    && (a.ActualWork > 0))
                {
                    toReturn.Actual_ToDate_Hours = GetWorkValue(a, a.ActualWork);
                }
                else
                {
                    toReturn.Actual_ToDate_Hours = null;
                }

                // The cost figures have no resource-type check, so any resource with a positive
                // cost reports it.
                if (_ipmdarSettings.ResourceFieldData.IncludeBaselineCost
                    && (a.BaselineCost > 0))
                {
                    toReturn.Budget_AtCompletion_Dollars = GetCostValue(a, a.BaselineCost);
                }
                else
                {
                    toReturn.Budget_AtCompletion_Dollars = null;
                }

                if (_ipmdarSettings.ResourceFieldData.IncludeRemainingCost
                    && (a.RemainingCost > 0))
                {
                    toReturn.Estimate_ToComplete_Dollars = GetCostValue(a, a.RemainingCost);
                }
                else
                {
                    toReturn.Estimate_ToComplete_Dollars = null;
                }

                if (_ipmdarSettings.ResourceFieldData.IncludeActualCost
                    && (a.ActualCost > 0))
                {
                    toReturn.Actual_ToDate_Dollars = GetCostValue(a, a.ActualCost);
                }
                else
                {
                    toReturn.Actual_ToDate_Dollars = null;
                }

                toReturn.PhysicalPercentComplete = null;
            }

            return toReturn;
        }

        #endregion I_IPMDAR_ObjectGenerator Implementation

        #region Helpers

        /// <summary>
        /// Returns null for any non-work resource. The value goes through its text form, so text
        /// TryParse rejects gives null. Minutes are divided by 60, so 480 becomes 8 hours.
        /// </summary>
        private double? GetWorkValue(Assignment a, dynamic workVal)
        {
            if (a.ResourceType != PjResourceTypes.pjResourceTypeWork)
            {
                return null;
            }
            double wV;
            if (!(double.TryParse(workVal.ToString(), out wV)))
                return null;

            wV /= 60;
            return wV;
        }

        /// <summary>
        /// The value goes through its text form, so text TryParse rejects gives null; the resource
        /// type is not checked.
        /// </summary>
        private double? GetCostValue(Assignment a, dynamic costVal)
        {
            double dv;
            if (!(double.TryParse(costVal.ToString(), out dv)))
                return null;

            // Costs are rounded to two decimals, so 12.345 becomes 12.34 under .NET's default
            // rounding to even, and 12.355 becomes 12.36.
            dv = Math.Round(dv, 2);
            return dv;
        }

        /// <summary>
        /// The configured ID field is read unless it is the unique ID field itself. When that field
        /// is blank, or unique ID is the setting, the multi-project helper's UID is used, so the
        /// result is never blank on that path.
        /// </summary>
        public string GetTaskUID(Task t)
        {
            string toReturn = string.Empty;

            if (_ipmdarSettings.TaskFieldData.IDField != PjField.pjTaskUniqueID)
            {
                toReturn = t.GetField(_ipmdarSettings.TaskFieldData.IDField);
            }

            if (string.IsNullOrWhiteSpace(toReturn))
            {
                toReturn = _multiProjectHelper.GetTaskUID(t).ToString();
            }

            return toReturn;
        }

        /// <summary>
        /// The starting value is empty, so the helper's resource UID is always the result.
        /// </summary>
        public string GetResourceUID(Resource r)
        {
            string toReturn = string.Empty;

            if (string.IsNullOrWhiteSpace(toReturn))
            {
                toReturn = _multiProjectHelper.GetResourceUID(r).ToString();
            }

            return toReturn;
        }

        #endregion Helpers
    }
}
