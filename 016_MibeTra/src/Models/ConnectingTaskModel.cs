/*
 * Holds a task's unique ID, name and project as bindable strings. FromTask builds one from an MS
 * Project task, and Clear blanks all three.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities.MultiProject;
using Prism.Mvvm;

namespace MibeTra.Models
{
    public class ConnectingTaskModel : BindableBase
    {
        private string _uniqueID;
        private string _name;
        private string _project;

        public string UniqueID
        {
            get { return _uniqueID; }
            set { SetProperty(ref _uniqueID, value); }
        }
        public string Name
        {
            get { return _name; }
            set { SetProperty(ref _name, value); }
        }
        public string Project
        {
            get { return _project; }
            set { SetProperty(ref _project, value); }
        }
        public void Clear()
        {
            UniqueID = string.Empty;
            Name = string.Empty;
            Project = string.Empty;
        }
        internal static ConnectingTaskModel FromTask(Task t, IMSPIntegratedProjectHelper mph = null)
        {
            ConnectingTaskModel tm = new ConnectingTaskModel();
            // A null task yields a model whose fields are still null, not the empty strings that
            // Clear leaves.
            if (t == null)
            {
                return tm;
            }
            // Without a helper the task's own UniqueID is used; with one, the helper's GetTaskUID
            // supplies the ID instead.
            if(mph == null)
            {
                tm.UniqueID = t.UniqueID.ToString();
            }
            else
            {
                tm.UniqueID = mph.GetTaskUID(t).ToString();
            }
            tm.Name = t.Name;
            tm.Project = t.Project;
            return tm;
        }
    }
}
