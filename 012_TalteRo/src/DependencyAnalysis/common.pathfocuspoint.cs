/*
 * The task a trace starts from, held both as its unique ID and as the Project task.
 */
using System;
using System.Threading.Tasks;
using MSP = Microsoft.Office.Interop.MSProject;

namespace TalteRo.DependencyAnalysis
{
    public class PathFocusPoint : IDisposable
    {
        #region Public Fields
        public int UniqueID { get; set; }
        public MSP.Task PointTask { get; set; }
        #endregion

        #region Public Methods
        public virtual void Dispose()
        {
            PointTask = null;
        }
        #endregion
        #region Overrides
        public override string ToString()
        {
            // Gives "UID - name", such as "15 - Pour slab", only when both are set; an ID of 0
            // counts as unset and falls back to the type name.
            if (UniqueID != 0 && PointTask != null)
            {
                return string.Format("{0} - {1}", UniqueID, PointTask.Name);
            }
            return base.ToString();
        }
        #endregion
    }
}
