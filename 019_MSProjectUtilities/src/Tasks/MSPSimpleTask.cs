/*
 * Holds a task's unique ID and name as bindable properties, built from a Microsoft Project task by
 * FromTask. A null task gives null. When a multi-project helper is given, the ID comes from that
 * helper instead of the task's own UniqueID; the name always comes from the task.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities.MultiProject;
using Prism.Mvvm;
using CyraVik.Common.Globalization;

namespace MSProjectUtilities.Tasks
{
    public class MSPSimpleTask : BindableBase
    {
        private int uniqueID;
        private string name;

        public MSPSimpleTask()
        {
        }

        /// <summary>
        /// SetProperty stores the value and raises a change notification only when the new value
        /// differs from the old one.
        /// </summary>
        public int UniqueID { get => uniqueID; set => SetProperty(ref uniqueID, value); }
        public string Name { get => name; set => SetProperty(ref name, value); }


        public static MSPSimpleTask FromTask(Task t, IMSPIntegratedProjectHelper multiProjectHelper = null )
        {
            if(t == null)
            {
                return null;
            }

            if(multiProjectHelper == null)
            {
                return new MSPSimpleTask()
                {
                    UniqueID = t.UniqueID,
                    Name = t.Name
                };
            }
            else
            {
                return new MSPSimpleTask()
                {
                    UniqueID = multiProjectHelper.GetTaskUID(t),
                    Name = t.Name
                };
            }

        }
    }
}
