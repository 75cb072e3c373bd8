/*
 * Base for classes that display a computed path inside a project. Derived classes implement
 * ShowDependencyPath and can clear earlier log fields first.
 */
using System.Linq;
using MSP = Microsoft.Office.Interop.MSProject;
using MSTools = MSProjectUtilities;

namespace TalteRo.DependencyAnalysis
{
    public abstract class DependencyPathShowerBase<TIn, TSettings>
        where TSettings : DependencyPathToolSettings
    {
        #region Public Methods

        public abstract void ShowDependencyPath(TIn pathObj, TSettings pathSettings);
        #endregion
        #region Protected Fields
        protected TSettings _settings;
        #endregion
        #region Protected Methods
        protected void ClearLogFields(MSP.Project prj, MSP.PjField[] fields)
        {
            // Clears only when the settings ask for it, so _settings must be assigned before this
            // runs. The given fields are then cleared on every task of the project.
            if (_settings.ClearPriorLogs)
            {
                MSTools.MSPFieldHelper.ClearTaskFields2(prj, MSTools.MSPTaskExtensions.ToArray(prj.Tasks), fields);
            }
        }
        #endregion
    }
}
