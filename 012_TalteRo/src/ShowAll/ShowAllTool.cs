/*
 * Builds ShowAllSettings from the application object. RunShowAll returns without acting when no
 * project is given.
 */
using Microsoft.Office.Interop.MSProject;
using CyraVik.Common;

namespace TalteRo.ShowAll
{
    public class ShowAllTool
    {
        public ShowAllSettings Settings { get; private set; }    
        public ShowAllTool(IAldeTix brasatecApp)
        {
            this.Settings = new ShowAllSettings(brasatecApp);
        }

        public void RunShowAll(Project prj)
        {
            if(prj == null)
            {
                return;
            }
  
            if(prj.CurrentGroup.ToString() != "No Group")
            {
                bool shouldClearGroupOnShowAll = Settings.AskToClearGroupOnShowAll;
            }
        }
    }
}
