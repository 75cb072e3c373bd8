/*
 * Declares the contracts for checking task links across the subprojects of a master project. They
 * are a reason enum, a row shape for external links to missing tasks, and a helper interface that
 * works with integrated UIDs and their source projects. The helper is IDisposable, so whoever
 * creates it must dispose it.
 */
using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using System.Windows.Forms;
using System.ComponentModel;

using MSProject = Microsoft.Office.Interop.MSProject;
using CyraVik.Common.TextServices;
using CyraVik.Common.FileServices;
using Forms = System.Windows.Forms;

using Prism.Events;

using MSProjectUtilities.Tasks;
using MSProjectUtilities.MultiProject;

using OfficeOpenXml;
using OfficeOpenXml.Attributes;


namespace MSProjectUtilities
{
    namespace MultiProject
    {
        /// <summary>
        /// NoIssue is 0, so a default or unset reason reads as no problem.
        /// </summary>
        [TypeConverter(typeof(CyraVik.Common.TextServices.EnumDescriptionTypeConverter))]
        public enum InvalidExternalDependencyReason
        {
            [Description("No Issue")]
            NoIssue = 0,
            [Description("Task could not be found")]
            TaskCouldNotBeFound = 1,
            [Description("Project could not be found")]
            ProjectCouldNotBeFound = 2,
            [Description("Task Name Doesn't Match")]
            TaskNameDoesntMatch = 3,
        }

        public interface I_InvalidExternalTaskReference
        {
            /// <summary>
            /// EPPlus orders these columns by Order, not by declaration. The table runs: project,
            /// missing UID, linked task's project, native UID, integrated UID, predecessor flag,
            /// successor flag.
            /// </summary>
            [EpplusTableColumn(Header = "Project of Non-existant Task", Order = 1)]
            string Project { get; set; }
            [EpplusTableColumn(Header = "Native UID of Non-existant Task", Order = 2)]
            int NonExistantUniqueID { get; set;  }
            [EpplusTableColumn(Header = "Native UID of Linked Task", Order = 4)]
            int BaseUniqueIdOfTaskLinkedInto { get; set; }
            [EpplusTableColumn(Header = "Integrated UID of Linked Task", Order = 5)]
            int IntegratedUniqueIdOfTaskLinkedInto { get; set; }
            [EpplusTableColumn(Header = "Project of Linked Task", Order = 3)]
            string ProjectOfTaskLinkedInto { get; set; }
            [EpplusTableColumn(Header = "Linked as Predecessor?", Order = 6)]
            bool LinkedAsPredecessor { get; set; }
            [EpplusTableColumn(Header = "Linked as Successor?", Order = 7)]
            bool LinkedAsSuccessor { get; set; }
        }

        public interface IMSPIntegratedProjectHelper : IDisposable
        {
            List<MSPSubproject> MSPSubProjects { get; set; }

            bool SubprojectInfoNeedsToBeRefreshed(MSProject.Project masterProject);

            void NotifyUserOfSubprojectRefresh();

            MSProject.Task GetExternalDependencySourceTask(MSProject.TaskDependency tDep, bool predecessor);

            void RefreshSubprojectList(MSProject.Project MasterProject);

            int GetTaskUID(MSProject.Task t);

            int GetResourceUID(MSProject.Resource r);

            /// <summary>
            /// Both lookups start from an integrated UID; only the project lookup also needs the
            /// master project.
            /// </summary>
            MSProject.Project GetSourceProjectFromUID(MSProject.Project MasterProject, int integratedUID);

            int GetSourceUID(int integratedUID);

            /// <summary>
            /// Two overloads: one scans a whole master project with a progress flag, the other
            /// takes a single task with its project optional and defaulting to null.
            /// </summary>
            IEnumerable<I_InvalidExternalTaskReference> GetInvalidExternalTaskReferences(MSProject.Project mastePrj, bool showProgress);

            IEnumerable<I_InvalidExternalTaskReference> GetInvalidExternalTaskReferences(MSProject.Task t, MSProject.Project prj = null);

            void SaveLinkedMasterProjectAs(MSProject.Project masterProject, string directory);

            IEnumerable<ExternalDependency> GetMasterProjectExternalDependencies(MSProject.Project masterPrj, bool showProgress);

        }
    }
}
