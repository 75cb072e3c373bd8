// Stands in for more of MS Project's object model that MibeTra calls: the project's Change event,
// its default start and finish times (stored as set), combination views and the undo/redo event.
namespace Microsoft.Office.Interop.MSProject
{
    public partial interface _IProjectDoc
    {
        event _EProjectDoc_ChangeEventHandler Change;
        object DefaultStartTime { get; set; }
        object DefaultFinishTime { get; set; }
    }

    public partial class ProjectClass
    {
        public event _EProjectDoc_ChangeEventHandler Change;
        public object DefaultStartTime { get; set; } = "8:00 AM";
        public object DefaultFinishTime { get; set; } = "5:00 PM";
    }

    public interface ViewCombination : View
    {
        View TopView { get; }
    }
}

namespace Microsoft.Office.Interop.MSProject
{
    public delegate void _EProjectApp2_OnUndoOrRedoEventHandler(string bstrLabel, string bstrGUID, bool fUndo);

    public partial interface _EProjectApp2_Event
    {
        event _EProjectApp2_OnUndoOrRedoEventHandler OnUndoOrRedo;
    }

    public partial class ApplicationClass
    {
        public event _EProjectApp2_OnUndoOrRedoEventHandler OnUndoOrRedo;
    }
}
