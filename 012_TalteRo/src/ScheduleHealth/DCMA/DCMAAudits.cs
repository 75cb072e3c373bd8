/*
 * Defines the DCMA critical path test audit, which fixes its audit kinds and starts with an empty
 * result, and the critical path options, whose setters raise change notifications that
 * DCMAAuditorSettingsBase writes back to the project.
 */
using MSProjectUtilities;
using Newtonsoft.Json;
using Prism.Mvvm;
using TalteRo.DependencyAnalysis;
using TalteRo.ScheduleHealth.General;

namespace TalteRo.ScheduleHealth.DCMA
{
    public class CriticalPathTestAudit : DCMAAudit
    {
        public CriticalPathTestResult Result { get; set; }

        public CriticalPathTestAudit() : base() {
            this.AuditType = AuditType.DCMA;
            this.DCMAAuditType = DCMAAuditType.CriticalPathTest;
            Result = new CriticalPathTestResult();
        }
    }

    /// <summary>
    /// Serialized as one JSON object whose member names follow these property names, so renaming
    /// one stops stored values for it from loading.
    /// </summary>
    public class CriticalPathSettings : BindableBase
    {
        CriticalPathIdentificationMethod criticalPathMethod;
        public CriticalPathIdentificationMethod CriticalPathMethod
        {
            get { return criticalPathMethod; }
            set { SetProperty(ref criticalPathMethod, value); }
        }

        MSPIdentifier taskIdentificationMode;
        public MSPIdentifier TaskIdentificationMode
        {
            get { return taskIdentificationMode; }
            set { SetProperty(ref taskIdentificationMode, value); }
        }

        int pathFocusTaskUniqueID;
        public int PathFocusTaskUniqueID
        {
            get { return pathFocusTaskUniqueID; }
            set { SetProperty(ref pathFocusTaskUniqueID, value); }
        }


    }





}
