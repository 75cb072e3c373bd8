/*
 * Full settings for the fourteen-point audit: one Run switch per DCMAAuditType check, Exclude
 * switches for milestones and the four special task kinds, the baseline to use, fields for Excel
 * export, and extra audits to offer or run. Through its base interfaces it also saves, resets,
 * handles events, disposes and clones.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using CyraVik.Common.Events;
using CyraVik.Common.Settings;
using System;
using System.Collections;

namespace TalteRo.ScheduleHealth.DCMA
{
    /// <summary>
    /// IScheduleHealthSettings arrives both directly and through IDCMAAuditSettings; the language
    /// merges the two into one set of members, so each member is implemented only once.
    /// </summary>
    public interface IFourteenPointSettings : ISavableSettings, IResettable, IDCMAAuditSettings, IScheduleHealthSettings, TalteRo.Settings.ITaskPaneSettings, IHasEvents, IDisposable, ICloneable
    {
        int HighBaselineDurationMinutesDefinition { get; set; }
        bool RunMissingLinksAudit { get; set; }
        bool RunNegativeLagAudit { get; set; }
        bool RunPositiveLagAudit { get; set; }
        bool RunSFDependenciesAudit { get; set; }
        bool RunSSorFFDependenciesAudit { get; set; }
        bool RunFSDependenciesAudit { get; set; }
        bool RunHardConstraintsAudit { get; set; }
        bool RunHighTotalFloatAudit { get; set; }
        bool RunNegativeFloatAudit { get; set; }
        bool RunHighBaselineDurationAudit { get; set; }
        bool RunInvalidDatesAudit { get; set; }
        bool RunNoWorkOrCostAudit { get; set; }
        bool RunLateToBaselineFinishAudit { get; set; }
        bool RunCriticalPathTest { get; set; }
        bool RunCriticalPathLengthIndex { get; set; }
        bool RunBaselineExecutionIndex { get; set; }
        bool ExcludeLOEs { get; set; }
        bool ExcludeMilestones { get; set; }
        bool ExcludePlanningPackages { get; set; }
        bool ExcludeScheduleMargins { get; set; }
        bool ExcludeSVTs { get; set; }
        /// <summary>
        /// These are non-generic IList, so items come back as object and must be cast when read.
        /// </summary>
        IList PossibleAdditionalAudits { get; set; }
        IList AdditionalAuditsSelected { get; set; }
        PjField[] TaskFieldsForExcelExport { get; set; }
        MSPBaseline SelectedBaseline { get; set; }

        bool AtLeastOne14PointAuditIsSetToRun();
    }
}
