/*
 * Holds the task export mapping: which MS Project field supplies each task attribute, optional
 * string evaluation conditions for the subtype and planning level fields, and the duration unit.
 * Only the two conditions and DurationUnit raise PropertyChanged; the field mappings are plain
 * auto-properties that notify nothing. The constructor runs ResetToDefault, which leaves most
 * mappings null and points only ID, name, critical path and percent complete at built-in fields.
 */
using Microsoft.Office.Interop.MSProject;
using Prism.Mvvm;
using ElvaZa.IPMDAR.Enums;
using CyraVik.Common;
using CyraVik.Common.Settings;
using CyraVik.Common.TextServices;
using System;

namespace ElvaZa.IPMDAR.Settings
{
    /// <summary>
    /// Contains the settings associated with creating the task related files.
    /// </summary>
    public class IPMDAR_TaskSettings : BindableBase, IResettable
    {
        private PositiveStringEvaluationCondition? _taskSubTypeEvaluationCondition;
        private PositiveStringEvaluationCondition? _taskPlanningLevelIDEvaluationCondition;
        private IPMDARDurationUnit _durationUnit;

        public event EventHandler AfterReset;

        /// <summary>
        /// The non-nullable mappings (ID, name, critical path and calculated percent complete)
        /// always name a field. The nullable ones may be null, which is their reset state.
        /// </summary>
        public PjField IDField { get; set; }
        public PjField TaskNameField { get; set; }
        public PjField? TaskSubtypeField { get; set; }
        public PositiveStringEvaluationCondition? TaskSubTypeEvaluationCondition { get => _taskSubTypeEvaluationCondition; set => SetProperty(ref _taskSubTypeEvaluationCondition, value); }
        public PjField? TaskPlanningLevelIdField { get; set; }
        public PositiveStringEvaluationCondition? TaskPlanningLevelIDEvaluationCondition { get => _taskPlanningLevelIDEvaluationCondition; set => SetProperty(ref _taskPlanningLevelIDEvaluationCondition, value); }
        public PjField? WBSField { get; set; }
        public PjField? OBSField { get; set; }
        public PjField? ControlAccountField { get; set; }
        public PjField? WorkPackageField { get; set; }
        public PjField? IMPIdField { get; set; }
        public PjField? SOWReferenceField { get; set; }
        public PjField? SubcontractorRefField { get; set; }
        public PjField? EarnedValueTechniqueIdField { get; set; }
        public PjField? OtherEarnedValueTechniqueField { get; set; }
        public PjField? SourceSubprojectRefField { get; set; }
        public PjField? SourceTaskRefField { get; set; }
        public PjField? CommentsField { get; set; }
        public PjField CriticalPathField { get; set; }
        public PjField? DrivingPathField { get; set; }
        public PjField? BaselineStartField { get; set; }
        public PjField? BaselineFinishField { get; set; }
        public PjField CalculatedPerCompleteField { get; set; }
        public PjField? AssessedPercentCompleteField { get; set; }
        public IPMDARDurationUnit DurationUnit { get => _durationUnit; set => SetProperty(ref _durationUnit, value); }

        /// <summary>
        /// Creates a new instance of <see cref="IPMDAR_TaskSettings"/>
        /// </summary>
        public IPMDAR_TaskSettings() => ResetToDefault();

        /// <summary>
        /// BaselineStartField and BaselineFinishField are not assigned here, so a reset keeps their
        /// current values; on a new instance they start as null.
        /// </summary>
        public void ResetToDefault()
        {
            // Maps to the task's unique ID field, not the row ID field.
            IDField = PjField.pjTaskUniqueID;
            TaskNameField = PjField.pjTaskName;
            // Each mapping field is cleared together with its evaluation condition, so subtype and
            // planning level are reset as pairs.
            TaskSubtypeField = null;
            TaskSubTypeEvaluationCondition = null;
            TaskPlanningLevelIdField = null;
            TaskPlanningLevelIDEvaluationCondition = null;
            WBSField = null;
            OBSField = null;
            ControlAccountField = null;
            WorkPackageField = null;
            IMPIdField = null;
            SOWReferenceField = null;
            SubcontractorRefField = null;
            EarnedValueTechniqueIdField = null;
            OtherEarnedValueTechniqueField = null;
            SourceSubprojectRefField = null;
            SourceTaskRefField = null;
            CommentsField = null;
            CriticalPathField = PjField.pjTaskCritical;
            DrivingPathField = null;
            CalculatedPerCompleteField = PjField.pjTaskPercentComplete;
            AssessedPercentCompleteField = null;

            // Defaults to HOURS, and setting it through the property raises PropertyChanged.
            DurationUnit = IPMDARDurationUnit.HOURS;
        }
    }
}
