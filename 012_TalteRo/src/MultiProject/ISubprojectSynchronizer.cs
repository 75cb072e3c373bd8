/*
 * Exchanges data between a project and subprojects given as address strings in three modes. Each
 * mode has its own settings object and a get method and a post method that return a mode-specific
 * result.
 */
using System.Collections.Generic;

namespace TalteRo.MultiProject
{
    public interface ISubprojectSynchronizer
    {
        SynchronizerHandoffSettings HandoffOptions { get; set; }
        SynchronizerSummarizationSettings SummarizationOptions { get; set; }
        SynchronizerOneToOneSettings OneToOneOptions { get; set; }

        void InitializeProperties(Microsoft.Office.Interop.MSProject.Project prj);

        void SaveProperties(Microsoft.Office.Interop.MSProject.Project prj);

        /// <summary>
        /// Handoff dates; both directions return HandoffSyncResult.
        /// </summary>
        HandoffSyncResult GetHandoffDatesFromSubprojects(Microsoft.Office.Interop.MSProject.Project prj, IEnumerable<string> remoteProjectAddresses);
        HandoffSyncResult PostHandoffDatesToSubprojects(Microsoft.Office.Interop.MSProject.Project prj, IEnumerable<string> remoteProjectAddresses);


        /// <summary>
        /// Summarized dates, reported through HammockSyncResult.
        /// </summary>
        HammockSyncResult GetSummarizedDatesFromSubprojects(Microsoft.Office.Interop.MSProject.Project prj, IEnumerable<string> remoteProjectAddresses);
        HammockSyncResult PostSummarizedDatesToSubprojects(Microsoft.Office.Interop.MSProject.Project prj, IEnumerable<string> remoteProjectAddresses);

        /// <summary>
        /// Unlike the other pairs, post is declared before get; both return OneToOneSyncResult.
        /// </summary>
        OneToOneSyncResult PostOneToOneDataToSubprojects(Microsoft.Office.Interop.MSProject.Project prj, IEnumerable<string> remoteProjectAddresses);
        OneToOneSyncResult GetOneToOneDataFromSubprojects(Microsoft.Office.Interop.MSProject.Project prj, IEnumerable<string> remoteProjectAddresses);
    }
}
