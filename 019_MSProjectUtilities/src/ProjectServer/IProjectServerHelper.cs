/*
 * Declares the Project Server helper contract. It covers the saved department, server URL and
 * enterprise field lists, and loading PWA project details and enterprise fields from a given
 * server URL. It also holds an array of copied tasks beside PasteTasks. The helper is disposable
 * and raises EnterpriseFieldsChanged.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;

using Microsoft.SharePoint.Client;
using Microsoft.ProjectServer.Client;
using System.Security;
using Forms = System.Windows.Forms;

using MSProject = Microsoft.Office.Interop.MSProject;
using MSProjectUtilities.Fields;
using CyraVik.Common.FileServices;
using MSProjectUtilities.MultiProject;
using Newtonsoft.Json;


namespace MSProjectUtilities.ProjectServer
{
    public interface IProjectServerHelper : IDisposable
    {
        /// <summary>
        /// Plain EventHandler, so the event args carry no field data.
        /// </summary>
        event EventHandler EnterpriseFieldsChanged;

        String SavedCurrentDepartment { get; }
        String SavedServerURL { get; }

        // copied tasks for Project Paste or Regular Paste
        MSProject.Task[] CopiedTasks { get; set; }

        List<IMSPEnterpriseField> GetSavedEnterpriseFields();
        List<MSPEnterpriseFieldModel> GetSavedEnterpriseFieldModelsList();
        void SaveCurrentDepartment(String department);
        void SaveServerURL(String url);
        Boolean SaveEnterpriseFieldsList(List<MSPEnterpriseFieldModel> enterpriseFields);
        List<PWAProjectDetails> GetEnterpriseProjectDetails(String serverURL);
        List<EnterpriseFieldDetails> LoadAllPWAEnterpriseFields(String serverURL);
        /// <summary>
        /// Awaitable form of LoadAllPWAEnterpriseFields, with the same input and result list type.
        /// </summary>
        Task<List<EnterpriseFieldDetails>> LoadAllPWAEnterpriseFieldsAsync(String serverURL);
        bool PasteTasks();

    }
}
