// Stands in for the MS Project application events (_EProjectApp2) the add-ins hook; the stand-in
// application keeps one handler list per event for its single running instance and raises them
// through Raise*.
namespace Microsoft.Office.Interop.MSProject
{
    public delegate void _EProjectApp2_WindowSelectionChangeEventHandler(Window Window, Selection sel, object selType);
    public delegate void _EProjectApp2_ProjectBeforeCloseEventHandler(Project pj, ref bool Cancel);
    public delegate void _EProjectApp2_ProjectBeforeTaskChangeEventHandler(Task tsk, PjField Field, object NewVal, ref bool Cancel);
    public delegate void _EProjectApp2_ProjectBeforeTaskDeleteEventHandler(Task tsk, ref bool Cancel);
    public delegate void _EProjectApp2_ProjectBeforeTaskNewEventHandler(Project pj, ref bool Cancel);
    public delegate void _EProjectApp2_ProjectTaskNewEventHandler(Project pj, int ID);
    public delegate void _EProjectApp2_ProjectBeforeAssignmentChangeEventHandler(Assignment asg, PjAssignmentField Field, object NewVal, ref bool Cancel);
    public delegate void _EProjectApp2_ProjectBeforeAssignmentDeleteEventHandler(Assignment asg, ref bool Cancel);
    public delegate void _EProjectApp2_ProjectAssignmentNewEventHandler(Project pj, int ID);
    public delegate void _EProjectApp2_ProjectBeforeSaveBaselineEventHandler(Project pj, bool Interim, PjBaselines bl, PjSaveBaselineFrom InterimCopy, PjSaveBaselineTo InterimInto, bool AllTasks, bool RollupToSummaryTasks, bool RollupFromSubtasks, EventInfo Info);
    public delegate void _EProjectApp2_ProjectBeforeClearBaselineEventHandler(Project pj, bool Interim, PjBaselines bl, PjSaveBaselineTo InterimFrom, bool AllTasks, EventInfo Info);

    public partial interface _EProjectApp2_Event
    {
        event _EProjectApp2_WindowSelectionChangeEventHandler WindowSelectionChange;
        event _EProjectApp2_ProjectBeforeCloseEventHandler ProjectBeforeClose;
        event _EProjectApp2_ProjectBeforeTaskChangeEventHandler ProjectBeforeTaskChange;
        event _EProjectApp2_ProjectBeforeTaskDeleteEventHandler ProjectBeforeTaskDelete;
        event _EProjectApp2_ProjectBeforeTaskNewEventHandler ProjectBeforeTaskNew;
        event _EProjectApp2_ProjectTaskNewEventHandler ProjectTaskNew;
        event _EProjectApp2_ProjectBeforeAssignmentChangeEventHandler ProjectBeforeAssignmentChange;
        event _EProjectApp2_ProjectBeforeAssignmentDeleteEventHandler ProjectBeforeAssignmentDelete;
        event _EProjectApp2_ProjectAssignmentNewEventHandler ProjectAssignmentNew;
        event _EProjectApp2_ProjectBeforeSaveBaselineEventHandler ProjectBeforeSaveBaseline;
        event _EProjectApp2_ProjectBeforeClearBaselineEventHandler ProjectBeforeClearBaseline;
    }

    public partial class ApplicationClass
    {
        static _EProjectApp2_WindowSelectionChangeEventHandler windowSelectionChange;
        static _EProjectApp2_ProjectBeforeCloseEventHandler projectBeforeClose;
        static _EProjectApp2_ProjectBeforeTaskChangeEventHandler projectBeforeTaskChange;
        static _EProjectApp2_ProjectBeforeTaskDeleteEventHandler projectBeforeTaskDelete;
        static _EProjectApp2_ProjectBeforeTaskNewEventHandler projectBeforeTaskNew;
        static _EProjectApp2_ProjectTaskNewEventHandler projectTaskNew;
        static _EProjectApp2_ProjectBeforeAssignmentChangeEventHandler projectBeforeAssignmentChange;
        static _EProjectApp2_ProjectBeforeAssignmentDeleteEventHandler projectBeforeAssignmentDelete;
        static _EProjectApp2_ProjectAssignmentNewEventHandler projectAssignmentNew;
        static _EProjectApp2_ProjectBeforeSaveBaselineEventHandler projectBeforeSaveBaseline;
        static _EProjectApp2_ProjectBeforeClearBaselineEventHandler projectBeforeClearBaseline;

        public event _EProjectApp2_WindowSelectionChangeEventHandler WindowSelectionChange { add => windowSelectionChange += value; remove => windowSelectionChange -= value; }
        public event _EProjectApp2_ProjectBeforeCloseEventHandler ProjectBeforeClose { add => projectBeforeClose += value; remove => projectBeforeClose -= value; }
        public event _EProjectApp2_ProjectBeforeTaskChangeEventHandler ProjectBeforeTaskChange { add => projectBeforeTaskChange += value; remove => projectBeforeTaskChange -= value; }
        public event _EProjectApp2_ProjectBeforeTaskDeleteEventHandler ProjectBeforeTaskDelete { add => projectBeforeTaskDelete += value; remove => projectBeforeTaskDelete -= value; }
        public event _EProjectApp2_ProjectBeforeTaskNewEventHandler ProjectBeforeTaskNew { add => projectBeforeTaskNew += value; remove => projectBeforeTaskNew -= value; }
        public event _EProjectApp2_ProjectTaskNewEventHandler ProjectTaskNew { add => projectTaskNew += value; remove => projectTaskNew -= value; }
        public event _EProjectApp2_ProjectBeforeAssignmentChangeEventHandler ProjectBeforeAssignmentChange { add => projectBeforeAssignmentChange += value; remove => projectBeforeAssignmentChange -= value; }
        public event _EProjectApp2_ProjectBeforeAssignmentDeleteEventHandler ProjectBeforeAssignmentDelete { add => projectBeforeAssignmentDelete += value; remove => projectBeforeAssignmentDelete -= value; }
        public event _EProjectApp2_ProjectAssignmentNewEventHandler ProjectAssignmentNew { add => projectAssignmentNew += value; remove => projectAssignmentNew -= value; }
        public event _EProjectApp2_ProjectBeforeSaveBaselineEventHandler ProjectBeforeSaveBaseline { add => projectBeforeSaveBaseline += value; remove => projectBeforeSaveBaseline -= value; }
        public event _EProjectApp2_ProjectBeforeClearBaselineEventHandler ProjectBeforeClearBaseline { add => projectBeforeClearBaseline += value; remove => projectBeforeClearBaseline -= value; }

        /// <summary>What MS Project raises before a user's edit of a task field lands; false when a handler cancelled it.</summary>
        public static bool RaiseProjectBeforeTaskChange(Task tsk, PjField field, object newVal)
        {
            // Unlike MS Project, which applies the edit itself once no handler sets Cancel, this
            // only runs the handlers and reports whether the change may go ahead; setting the
            // field stays with the caller.
            bool cancel = false;
            projectBeforeTaskChange?.Invoke(tsk, field, newVal, ref cancel);
            return !cancel;
        }
    }
}
