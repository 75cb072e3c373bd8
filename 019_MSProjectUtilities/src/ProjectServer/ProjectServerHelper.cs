/*
 * Stores enterprise field lists, the current department and the server URL in the registry, with
 * field lists saved as JSON, and turns saved field names into Project field objects through the
 * running Project application. It reads custom fields, projects and publish jobs from a PWA site
 * through a ProjectContext. It first tries default network credentials and, for https URLs,
 * retries with a web-login cookie. It also pastes a set of copied tasks into the active project,
 * recreating baselines, constraints, durations, dependencies, assignments and field values.
 * Instance members use a fixed per-user key, while the static members resolve services from the
 * container and use a path under the application's base registry path. CopiedTasks must be set
 * before PasteTasks, whose copied-to-new task map drives the later paste steps.
 */
using Microsoft.Office.Interop.MSProject;
using Microsoft.ProjectServer.Client;
using Microsoft.SharePoint.Client;
using Newtonsoft.Json;
using CyraVik.Common;
using CyraVik.Common.Logging;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading.Tasks;
using Task = Microsoft.Office.Interop.MSProject.Task;
using Exception = System.Exception;

// ReSharper disable once CheckNamespace
namespace MSProjectUtilities.ProjectServer
{
    using MultiProject;
    using System.Runtime.CompilerServices;
    using Prism.Events;
    using Extensions;
    using Fields;
    using Prism.Ioc;
    using CyraVik.Common.Registry;

    /// <summary>
    ///     This helper class is intended to help integration with Microsoft Project Server.
    /// </summary>
    public class ProjectServerHelper : IProjectServerHelper, IDisposable
    {
        /// <summary>
        /// Per-user key holding the EnterpriseFields, CurrentDepartment and ServerURL values read
        /// and written by the instance members; the static GetSavedCurrentDepartment also reads
        /// CurrentDepartment from here.
        /// </summary>
        private const string REG_PATH = @"HKEY_CURRENT_USER\Software\CyraVik\Project Server";
        private Microsoft.Office.Interop.MSProject.Application _prjApp;
        private readonly IAldeTix _ssiApp;
        private readonly IMSPIntegratedProjectHelper _mph;
        private readonly IEventAggregator _ea;
        /// <summary>
        /// Value name used by the static members under BaseRegistryPath\Default Settings\Enterprise
        /// Fields. It is a separate store from the "EnterpriseFields" value under REG_PATH that the
        /// instance members use.
        /// </summary>
        private const String REG_KEY_NAME = "EnterpriseFieldsList";

        /// <summary>
        /// Raised only by SaveEnterpriseFieldsList, after the registry write.
        /// </summary>
        public event EventHandler EnterpriseFieldsChanged;

        /// <summary>
        ///     Initializes a new instance of the <see cref="ProjectServerHelper" /> class.
        /// </summary>
        public ProjectServerHelper(IAldeTix ssiApp, IMSPApp mspApp, IMSPIntegratedProjectHelper mph, IEventAggregator ea)
        {
            // Only the Application object is kept from mspApp; all field-name lookups and task
            // inserts go through it.
            _prjApp = mspApp.Application;
            _ssiApp = ssiApp;
            _mph = mph;
            _ea = ea;
            // Starts as an empty array so PasteTasks can test Length directly; Dispose later sets
            // it to null.
            CopiedTasks = Array.Empty<Microsoft.Office.Interop.MSProject.Task>();
            // Department and URL are read once here, so SavedCurrentDepartment holds the registry
            // value or "None" before any department filtering runs.
            LoadSavedCurrentDepartment();
            LoadSavedServerURL();
        }

        /// <summary>
        /// Empty string when no URL has been saved; changed only through SaveServerURL.
        /// </summary>
        public string SavedServerURL { get; private set; }

        /// <summary>
        /// "None" when nothing is saved; GetSavedEnterpriseFields filters registry fields by this
        /// value.
        /// </summary>
        public string SavedCurrentDepartment { get; private set; }

        /// <summary>
        ///     Gets the enterprise fields.
        /// </summary>
        /// <value>
        ///     The enterprise fields.
        /// </value>
        public List<IMSPEnterpriseField> GetSavedEnterpriseFields()
        {
            // get enterprise fields
            var retFields = new List<IMSPEnterpriseField>();
            // Legacy CSV fields are added first, with a blank department, so they are returned
            // whatever the current department is. When Distinct runs below, a legacy field that
            // the comparer treats as equal to a registry field is the one kept, because Distinct
            // keeps the first occurrence.
            retFields.AddRange(GetLegacyEnterpriseFields());
            var eFields = RegistryHelper.GetRegistryKeyValue<String>(REG_PATH, "EnterpriseFields", string.Empty);
            if (!string.IsNullOrWhiteSpace(eFields))
            {
                var mspEFields = new List<MSPEnterpriseFieldModel>();
                mspEFields = JsonConvert.DeserializeObject<List<MSPEnterpriseFieldModel>>(eFields);
                if (mspEFields.Any())
                {
                    foreach (var eField in mspEFields)
                    {
                        if (IsFieldDepartmentCurrentSavedDepartment(eField))
                        {
                            // The stored EntityType number is cast straight to PjFieldType, so
                            // saved values must use the PjFieldType numbering.
                            var fieldType = (PjFieldType)eField.EntityType;
                            try
                            {
                                // A name Project cannot resolve throws, and so does a field object
                                // that is not an IMSPEnterpriseField. Both cases are caught below
                                // and that entry is skipped.
                                var fieldConstVal = _prjApp.Application.FieldNameToFieldConstant2(eField.FieldName, fieldType);
                                var o = MSPField.FromFieldConstant(fieldConstVal, _prjApp.Application);
                                var ef = (IMSPEnterpriseField)o;
                                ef.DataType = (MSPFieldDataType)eField.DataType;
                                ef.Department = eField.Department;
                                retFields.Add(ef);
                            }
                            catch (System.Exception ex) { }
                        }
                    }
                    // Deduplication runs only when the registry list is non-empty; with no
                    // registry value, the legacy list is returned as read.
                    retFields = retFields.Distinct(new MSPEnterpriseFieldComparer()).ToList();
                }

            }

            return retFields;
        }

        /// <summary>
        /// The department "None" (in any case) also matches fields whose department is blank.
        /// Otherwise the comparison ignores case. A null Department on the field counts as blank.
        /// </summary>
        private bool IsFieldDepartmentCurrentSavedDepartment(MSPEnterpriseFieldModel eField)
        {
            bool retVal = false;

            // Example: with the saved department "None", fields whose department is "NONE", null,
            // "" or "  " match. With "Finance", only departments equal to "finance" ignoring case
            // match, and blank ones do not.
            if (SavedCurrentDepartment.ToLower() == "none")
            {
                if (eField.Department?.ToLower() == "none" || string.IsNullOrWhiteSpace(eField.Department))
                {
                    retVal = true;
                }
            }
            else if (eField.Department?.ToLower() == SavedCurrentDepartment.ToLower())
            {
                retVal = true;
            }

            return retVal;
        }

        private List<IMSPEnterpriseField> GetLegacyEnterpriseFields()
        {
            var retFields = new List<IMSPEnterpriseField>();
            // The CSV is read from the install directory's Enterprise folder. Each line is
            // expected as "name,datatype", and every name is resolved as a task field.
            var efile = System.IO.Path.Combine(_ssiApp.InstallDirectory, "Enterprise", "eFields.csv");
            if (System.IO.File.Exists(efile))
            {
                System.IO.FileInfo fi = new System.IO.FileInfo(efile);
                using (StreamReader sr = new StreamReader(fi.OpenRead()))
                {
                    var enterpriseFields = new List<MSPEnterpriseFieldModel>();
                    string line;
                    while ((line = sr.ReadLine()) != null)
                    {
                        // A line without a comma resolves its name but then fails on parts[1]; the
                        // exception is swallowed and the line is skipped.
                        var parts = line.Split(',');
                        try
                        {
                            var fVal =
                                _prjApp.Application.FieldNameToFieldConstant2(parts[0], PjFieldType.pjTask);
                            var o = MSPField.FromFieldConstant(fVal, _prjApp.Application);
                            var ef = (IMSPEnterpriseField)o;
                            // Accepts an MSPFieldDataType name or a numeric string; anything else
                            // falls back to Text rather than dropping the field.
                            if (Enum.TryParse(parts[1], out MSPFieldDataType dType))
                            {
                                ef.DataType = dType;
                            }
                            else
                            {
                                ef.DataType = MSPFieldDataType.Text;
                            }

                            // A blank department means these fields pass the department check for
                            // the saved department "None", and they are added without that check
                            // anyway.
                            ef.Department = String.Empty;
                            retFields.Add(ef);
                        }
                        catch (Exception e) { }
                    }
                }
            }

            return retFields;
        }

        /// <summary>
        ///     Saves the enterprise fields.
        /// </summary>
        /// <param name="enterpriseFields">The enterprise fields.</param>
        public bool SaveEnterpriseFieldsList(List<MSPEnterpriseFieldModel> enterpriseFields)
        {
            var retVal = false;
            if (enterpriseFields != null)
            {
                // Duplicates by the model comparer are removed before saving. An empty list is
                // stored as an empty string, which GetSavedEnterpriseFields treats as no registry
                // fields.
                enterpriseFields = enterpriseFields.Distinct(new MSPEnterpriseFieldModelComparer()).ToList();
                var sVal = string.Empty;
                if (enterpriseFields.Any())
                {
                    sVal = JsonConvert.SerializeObject(enterpriseFields);
                }
                RegistryHelper.SaveRegistryKeyValue(REG_PATH, "EnterpriseFields", sVal);
                retVal = true;
                // The event fires after every successful save, including one that cleared the
                // list; a null argument writes nothing and raises nothing.
                OnEnterpriseFieldsChanged();
            }

            return retVal;
        }

        protected virtual void OnEnterpriseFieldsChanged()
        {
            EnterpriseFieldsChanged?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>
        /// Returns the stored models as saved, with no department filter, no legacy CSV entries and
        /// no Project lookup; it returns an empty list when the value is blank.
        /// </summary>
        public List<MSPEnterpriseFieldModel> GetSavedEnterpriseFieldModelsList()
        {
            // get enterprise fields
            var retFields = new List<MSPEnterpriseFieldModel>();
            var eFields =
                RegistryHelper.GetRegistryKeyValue<String>(REG_PATH, "EnterpriseFields", string.Empty);
            if (!string.IsNullOrWhiteSpace(eFields))
            {
                retFields = JsonConvert.DeserializeObject<List<MSPEnterpriseFieldModel>>(eFields);
            }

            return retFields;
        }

        /// <summary>
        ///     Creates an IMSPField from a PjField constant.
        /// </summary>
        /// <param name="fConst"></param>
        /// <returns></returns>
        public IMSPEnterpriseField FromFieldConstant(PjField fConst)
        {
            // Each call rebuilds the whole list (registry read, CSV read and Project lookups) and
            // returns the first field with this constant, or null.
            return GetSavedEnterpriseFields().Where(ef => ef.FieldConstant == fConst).FirstOrDefault();
        }

        /// <summary>
        /// A blank URL yields an empty list without contacting the server; errors from the query
        /// propagate to the caller.
        /// </summary>
        public List<EnterpriseFieldDetails> LoadAllPWAEnterpriseFields(string serverURL)
        {
            var fieldsFound = new List<EnterpriseFieldDetails>();
            if (string.IsNullOrWhiteSpace(serverURL))
            {
                return fieldsFound;
            }
            using (var serverContext = new ProjectContext(serverURL))
            {
                var fields = serverContext.CustomFields;
                // The local function only registers which properties to load. Nothing is fetched
                // until ExecuteQuery inside QueryPWA, so the fields collection can be enumerated
                // only after that call.
                void loadAllPWACustomFields()
                {
                    serverContext.Load(fields, f => f.Include(ff => ff.Id, ff => ff.InternalName, ff => ff.Name, i => i.TypeAsString, r => r.Formulas, r => r.Lookup, r => r.EnterpriseCustomFieldType, r => r.IsHierarchy, r => r.ProjectType,
                        r => r.LookupTable.Name, r => r.EntityType.Name,
                        r => r.LookupTable.Metadata, r => r.AttributesMask));
                }

                try
                {
                    QueryPWA(serverContext, loadAllPWACustomFields);
                }
                catch (Exception e)
                {
                    throw;
                }

                foreach (var field in fields)
                {
                    fieldsFound.Add(EnterpriseFieldDetails.FromPWACustomField(field));
                }

            }
            return fieldsFound;

        }

        /// <summary>
        /// Runs the synchronous load on a thread-pool thread; exceptions surface through the
        /// returned task.
        /// </summary>
        public Task<List<EnterpriseFieldDetails>> LoadAllPWAEnterpriseFieldsAsync(string serverURL)
        {
            return System.Threading.Tasks.Task.Run(() => LoadAllPWAEnterpriseFields(serverURL));
        }


        /// <summary>
        /// Runs the query with default credentials; if that fails and the URL is https, it runs it
        /// again with a login cookie. The result is the enumerable from LoadQuery, which
        /// ExecuteQuery fills.
        /// </summary>
        private static IEnumerable<T> QueryPWA<T>(ProjectContext serverContext, Func<IEnumerable<T>> query)
        {
            IEnumerable<T> retVal = null;
            var needToLogIn = false;

            // These ServicePointManager settings are process-wide, so they also apply to every
            // later web request in the process.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
            ServicePointManager.Expect100Continue = false;
            try
            {
                retVal = TryQueryProjectServer(serverContext, query);
            }
            catch (Exception)
            {
                if (!serverContext.Url.StartsWith("https", StringComparison.InvariantCultureIgnoreCase))
                {
                    throw;
                }

                needToLogIn = true;
            }

            if (needToLogIn)
            {
                try
                {
                    retVal = TryQueryProjectOnline(serverContext, query);
                }
                catch (Exception)
                {
                    // Failed to log into PWA
                    throw;
                }
            }

            return retVal;
        }

        /// <summary>
        /// Action-based variant used when the caller loads into an existing collection rather than
        /// using LoadQuery. It follows the same credential-then-cookie flow.
        /// </summary>
        private static void QueryPWA(ProjectContext ctx, Action loadAction)
        {

            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
            ServicePointManager.Expect100Continue = false;
            try
            {
                ctx.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials;
                // run it as is
                loadAction.Invoke();
                ctx.ExecuteQuery();
            }
            catch
            {
                // The load action is invoked again before the second ExecuteQuery, so the retry
                // asks for the same data.
                if (!ctx.Url.StartsWith("https", StringComparison.InvariantCultureIgnoreCase))
                {
                    // re-throw if the url is not https (PWA online)
                    throw;
                }
                // We're on Project Online, run it with a cookie container

                var cookies = WebLogin.GetWebLoginCookie(new Uri(ctx.Url));
                // The handler stays attached to this context, so any later query on the same
                // context also sends the cookies. Each request gets a new CookieContainer holding
                // the login cookies for the site URL.
                ctx.ExecutingWebRequest += (s, e) =>
                {
                    e.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
                    e.WebRequestExecutor.WebRequest.CookieContainer.SetCookies(new Uri(ctx.Url), cookies);
                };
                loadAction.Invoke();
                ctx.ExecuteQuery();
            }
        }


        /// <summary>
        /// query must be invoked before ExecuteQuery: LoadQuery only queues the request, and the
        /// returned enumerable is filled when ExecuteQuery runs. A null query skips the load and
        /// returns null.
        /// </summary>
        private static IEnumerable<T> TryQueryProjectServer<T>(ProjectContext serverContext, Func<IEnumerable<T>> query)
        {
            IEnumerable<T> retVal = null;
            serverContext.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials;
            try
            {
                retVal = query?.Invoke();
                serverContext.ExecuteQuery();
            }
            catch (Exception)
            {
                // Failed to log into PWA
                throw;
            }

            return retVal;
        }

        /// <summary>
        /// Obtains the login cookie, attaches it to every outgoing request, then runs the query
        /// once. A failure in either step propagates to QueryPWA.
        /// </summary>
        private static IEnumerable<T> TryQueryProjectOnline<T>(ProjectContext serverContext, Func<IEnumerable<T>> query)
        {
            string cookies;
            IEnumerable<T> retVal = null;
            var success = true;
            try
            {
                cookies = WebLogin.GetWebLoginCookie(new Uri(serverContext.Url));
                serverContext.ExecutingWebRequest +=
                    delegate (object sender, WebRequestEventArgs e)
                    {
                        e.WebRequestExecutor.WebRequest.CookieContainer = new CookieContainer();
                        e.WebRequestExecutor.WebRequest.CookieContainer.SetCookies(new Uri(serverContext.Url), cookies);
                    };
            }
            catch (Exception)
            {
                // Failed to log into PWA
                throw;
            }

            if (success)
            {
                try
                {
                    retVal = query?.Invoke();
                    serverContext.ExecuteQuery();
                }
                catch (Exception)
                {
                    // Failed to use login cookie to query PWA
                    throw;
                }
            }

            return retVal;
        }


        /// <summary>
        /// Returns a list of the Enterprise Projects from the PWA Url
        /// </summary>
        /// <param name="serverURL">PWA URL</param>
        /// <returns></returns>
        public List<PWAProjectDetails> GetEnterpriseProjectDetails(string serverURL)
        {
            // Returns null for a blank URL, whereas LoadAllPWAEnterpriseFields returns an empty
            // list in that case; callers must handle both.
            var projectsFound = new List<PWAProjectDetails>();
            if (string.IsNullOrWhiteSpace(serverURL))
            {
                return null;
            }

            using (var serverContext = new ProjectContext(serverURL))
            {
                var pwaProjects = serverContext.Projects;
                void loadAllPWAEnterpriseProjects()
                {
                    serverContext.Load(pwaProjects);
                }

                QueryPWA(serverContext, loadAllPWAEnterpriseProjects);
                foreach (var project in pwaProjects)
                {
                    // Template projects are excluded; every other project type is returned.
                    if (project.ProjectType != ProjectType.Template)
                        projectsFound.Add(PWAProjectDetails.FromPublishedPrject(project));
                }
            }

            return projectsFound;
        }

        private void LoadSavedCurrentDepartment()
        {
            SavedCurrentDepartment =
                RegistryHelper.GetRegistryKeyValue<String>(REG_PATH, "CurrentDepartment", "None");
        }

        /// <summary>
        /// Writes to the registry before updating the property; the next GetSavedEnterpriseFields
        /// call filters by the new value.
        /// </summary>
        public void SaveCurrentDepartment(string department)
        {
            RegistryHelper.SaveRegistryKeyValue(REG_PATH, "CurrentDepartment", department);
            SavedCurrentDepartment = department;
        }

        private void LoadSavedServerURL()
        {
            SavedServerURL = RegistryHelper.GetRegistryKeyValue<String>(REG_PATH, "ServerURL", "");
        }

        public void SaveServerURL(string url)
        {
            RegistryHelper.SaveRegistryKeyValue(REG_PATH, "ServerURL", url);
            SavedServerURL = url;
        }

        /// <summary>
        /// Set by the caller before PasteTasks. Null entries are skipped when the paste map is
        /// built.
        /// </summary>
        public Task[] CopiedTasks { get; set; }

        /// <summary>
        /// Returns false without changing the project when nothing was copied. Otherwise every copy
        /// is created first, so the dependency step can link any two pasted tasks.
        /// </summary>
        public bool PasteTasks()
        {
            if (CopiedTasks.Length == 0)
            {
                return false;
            }

            //Create paste map - copied Tasks as Keys, pasted tasks as Values
            var pasteMap = CreatePasteMap();

            // Loop through all copied tasks to paste attributes in order
            foreach (var tuple in pasteMap)
            {
                // The baseline step sets an SNET constraint at the baseline start and the baseline
                // duration, then saves the baseline. The next lines overwrite constraint, duration
                // and estimate with the copied task's current values, so the pasted task keeps its
                // baseline and its current schedule.
                PasteBaseline(tuple.Key, tuple.Value, _mph);
                tuple.Value.ConstraintType = tuple.Key.ConstraintType;
                tuple.Value.ConstraintDate = tuple.Key.ConstraintDate;
                tuple.Value.Duration = tuple.Key.Duration;
                tuple.Value.Estimated = tuple.Key.Estimated;
                PasteDependencies(tuple.Key, tuple.Value, MSPDependencyDirection.Predecessor, pasteMap);
                PasteDependencies(tuple.Key, tuple.Value, MSPDependencyDirection.Successor, pasteMap);
                // Actual start is set before assignments and actual duration after them. Remaining
                // values come last because PasteAssignmentRemainingValues acts only when the
                // pasted task is in progress.
                tuple.Value.ActualStart = tuple.Key.ActualStart;
                PasteAssignments(tuple.Key, tuple.Value);
                tuple.Value.ActualDuration = tuple.Key.ActualDuration;
                PasteAssignmentRemainingValues(tuple.Key, tuple.Value);
            }

            //Paste all the enterprise field attributes
            PasteFieldValues(pasteMap);

            return true;
        }

        /// <summary>
        /// Copies remaining work onto assignments whose resource UniqueID matches, and only for
        /// in-progress pasted tasks with assignments. Cost resources are left unchanged, and
        /// material assignments receive the value in string form.
        /// </summary>
        private static void PasteAssignmentRemainingValues(Task copiedTask, Task pastedTask)
        {
            if (pastedTask.Assignments.Count > 0 && pastedTask.IsInProgress())
            {
                var pstdAssignments = pastedTask.Assignments.ToArray();
                var cpyAssignments = copiedTask.Assignments.ToArray();
                for (var i = 0; i < cpyAssignments.Length; i++)
                {
                    var a = cpyAssignments[i];
                    var pAssign = pstdAssignments.FirstOrDefault(x => x.ResourceUniqueID == a.ResourceUniqueID);
                    if (pAssign != null)
                    {
                        switch (pAssign.ResourceType)
                        {
                            case PjResourceTypes.pjResourceTypeCost:
                                break;
                            case PjResourceTypes.pjResourceTypeWork:
                                pAssign.RemainingWork = a.RemainingWork;
                                break;
                            case PjResourceTypes.pjResourceTypeMaterial:
                                pAssign.RemainingWork = a.RemainingWork.ToString();
                                break;
                            default:
                                break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// The enterprise field list is fetched once and limited to task fields; then each
        /// copied/pasted pair is processed.
        /// </summary>
        private void PasteFieldValues(Dictionary<Task, Task> pasteMap)
        {
            var ef = GetSavedEnterpriseFields();
            ef = ef.Where(f => f.EntityType == MSPEntityType.Task).ToList();
            foreach (var tuple in pasteMap)
            {
                PasteFieldValues(ef, tuple.Key, tuple.Value);
            }
        }

        /// <summary>
        /// Builds the copied-to-pasted map. With a task selected, each copy is added through the
        /// selection at the selected task's ID and takes the copied name; with no selection, a
        /// blank task is appended to the active project. Adding the same task object twice makes
        /// Dictionary.Add throw.
        /// </summary>
        private Dictionary<Task, Task> CreatePasteMap()
        {
            var pasteMap = new Dictionary<Task, Task>();
            var selTask = _prjApp.FirstSelectedTask();
            foreach (var t in CopiedTasks)
            {
                if (t != null)
                {
                    Task pastedTask;
                    if (selTask != null)
                    {
                        pastedTask = _prjApp.ActiveSelection.Tasks.Add(t.Name, selTask.ID);
                    }
                    else
                    {
                        pastedTask = _prjApp.ActiveProject.Tasks.Add();
                    }

                    // Task mode is copied before any scheduling values so they are applied under
                    // the copied task's mode.
                    pastedTask.Manual = t.Manual;
                    pasteMap.Add(t, pastedTask);
                }
            }

            return pasteMap;
        }

        /// <summary>
        /// Writes a value only when the copied task's text differs from the project default for
        /// that field. Example: if the copied value is the same text MSPFieldHelper returns as the
        /// default, nothing is written. The comparison is on the string form.
        /// </summary>
        private void PasteFieldValues(List<IMSPEnterpriseField> enterpriseFields, Task copiedTask, Task pastedTask)
        {
            //copy over any editable fields that did not have a baseline saved.
            var editableFields = MSPFieldHelper.GetEditableStaticTaskFields();
            var baselineFields = MSPFieldHelper.GetBaselineFields(PjBaselines.pjBaseline);
            var proj = pastedTask.ProjectObject();
            var defValue = string.Empty;
            foreach (var field in editableFields)
            {
                if (!baselineFields.Contains(field))
                {
                    defValue = copiedTask.GetField(field);
                    if (defValue != MSPFieldHelper.DefaultValue(field, proj))
                    {
                        pastedTask.TrySetField2(field, defValue);
                    }
                }
            }

            // Enterprise fields are checked the same way, without the baseline exclusion applied
            // to the static fields.
            foreach (var field in enterpriseFields)
            {
                defValue = copiedTask.GetField(field.FieldConstant);
                if (defValue != MSPFieldHelper.DefaultValue(field.FieldConstant, proj))
                {
                    pastedTask.TrySetField2(field.FieldConstant, defValue);
                }
            }
        }

        /// <summary>
        /// With assignments, the task is made fixed-duration so that setting work changes units
        /// instead of the duration pasted earlier. Assignments are matched by resource UniqueID and
        /// added by resource ID when missing. Without assignments, task-level Work and Cost are
        /// copied when non-zero.
        /// </summary>
        private static void PasteAssignments(Task copiedTask, Task pastedTask)
        {
            if (copiedTask.Assignments.Count > 0)
            {
                pastedTask.Type = PjTaskFixedType.pjFixedDuration;
                var pstdAssignments = pastedTask.Assignments.ToArray();
                var cpyAssignments = copiedTask.Assignments.ToArray();
                for (var i = 0; i < cpyAssignments.Length; i++)
                {
                    var a = cpyAssignments[i];
                    var pAssign = pstdAssignments.FirstOrDefault(x => x.ResourceUniqueID == a.ResourceUniqueID);
                    if (pAssign == null)
                    {
                        //assign the resource
                        try
                        {
                            // The resource may not be assignable to the pasted task; the failure
                            // is swallowed, pAssign stays null and this assignment is skipped.
                            pAssign = pastedTask.Assignments.Add(ResourceID: a.ResourceID);
                        }
                        catch (Exception ex)
                        {
                        }
                    }

                    if (pAssign != null)
                    {
                        switch (pAssign.ResourceType)
                        {
                            case PjResourceTypes.pjResourceTypeCost:
                                pAssign.Cost = a.Cost;
                                break;
                            case PjResourceTypes.pjResourceTypeWork:
                                // The contour is set before the work so the work is spread with
                                // the copied contour.
                                pAssign.WorkContour = a.WorkContour;
                                pAssign.Work = a.Work;
                                break;
                            case PjResourceTypes.pjResourceTypeMaterial:
                                pAssign.WorkContour = a.WorkContour;
                                pAssign.Work = a.Work.ToString();
                                break;
                            default:
                                break;
                        }
                    }
                }
            }
            else
            {
                if (copiedTask.Work != 0)
                {
                    pastedTask.Work = copiedTask.Work;
                }

                if (copiedTask.Cost != 0)
                {
                    pastedTask.Cost = copiedTask.Cost;
                }
            }
        }

        /// <summary>
        /// Does nothing when the copied task has no baseline. Otherwise it loads the baseline
        /// values into the pasted task as current values and saves them as its baseline.
        /// Assignments added here are found by resource UniqueID in PasteAssignments, which then
        /// updates them instead of adding duplicates.
        /// </summary>
        private static void PasteBaseline(Task copiedTask, Task pastedTask, IMSPIntegratedProjectHelper mph)
        {
            if (copiedTask.HasBaseline())
            {
                pastedTask.ConstraintType = MSPConstraintType.pjSNET;
                pastedTask.ConstraintDate = copiedTask.BaselineStart;
                pastedTask.Duration = copiedTask.BaselineDuration;
                pastedTask.Type = PjTaskFixedType.pjFixedDuration;
                if (copiedTask.Assignments.Count > 0)
                {
                    // Effort-driven scheduling is turned off so adding each assignment does not
                    // redistribute work across the ones already added.
                    pastedTask.EffortDriven = false;
                    foreach (Assignment assign in copiedTask.Assignments)
                    {
                        if (assign.HasBaseline())
                        {
                            var pstdAssignment = pastedTask.Assignments.Add(ResourceID: assign.ResourceID);
                            pstdAssignment.Start = assign.BaselineStart;
                            pstdAssignment.Finish = assign.BaselineFinish;
                            pstdAssignment.WorkContour = assign.WorkContour;
                            switch (pstdAssignment.ResourceType)
                            {
                                case PjResourceTypes.pjResourceTypeCost:
                                    pstdAssignment.Cost = assign.BaselineCost;
                                    break;
                                case PjResourceTypes.pjResourceTypeWork:
                                    // Baseline work goes into remaining work, so the saved
                                    // baseline reflects the copied task's baseline amount.
                                    pstdAssignment.RemainingWork = assign.BaselineWork;
                                    break;
                                case PjResourceTypes.pjResourceTypeMaterial:
                                    pstdAssignment.RemainingWork = assign.BaselineWork.ToString();
                                    break;
                                default:
                                    break;
                            }
                        }
                    }
                }
                else
                {
                    // A task without assignments takes baseline work and cost at task level.
                    pastedTask.Work = copiedTask.BaselineWork;
                    pastedTask.Cost = copiedTask.BaselineCost;
                }

                pastedTask.FixedCost = copiedTask.BaselineFixedCost;
                // The baseline is saved only after every baseline-derived value has been set on
                // the pasted task.
                pastedTask.SetBaseline(mph);
            }
        }

        /// <summary>
        /// Splits the copied task's dependencies into links with tasks outside the copied set and
        /// links with other copied tasks. Example: copies A and B, with external X preceding A and
        /// A preceding B. The pasted A' is linked after X, and the pasted B' is linked after A'
        /// rather than A.
        /// </summary>
        private void PasteDependencies(Task copiedTask, Task pastedTask, MSPDependencyDirection depDir,
            Dictionary<Task, Task> pasteMap)
        {
            TaskDependency[] deps = null;
            // The copied task itself is excluded, so a dependency pointing back to it is treated
            // as an outside link.
            var copiedTaskUIDs = CopiedTasks.Where(x => x != copiedTask).Select(x => _mph.GetTaskUID(x));
            deps = copiedTask.Dependencies(depDir, _mph);
            var depsBetweenPastedTasks = new List<TaskDependency>();
            var depsOutsidePastedTasks = new List<TaskDependency>();
            if (depDir == MSPDependencyDirection.Predecessor)
            {
                depsOutsidePastedTasks = deps.Where(x => !copiedTaskUIDs.Contains(_mph.GetTaskUID(x.From))).ToList();
                depsBetweenPastedTasks = deps.Where(x => copiedTaskUIDs.Contains(_mph.GetTaskUID(x.From))).ToList();
            }
            else
            {
                depsOutsidePastedTasks = deps.Where(x => !copiedTaskUIDs.Contains(_mph.GetTaskUID(x.To))).ToList();
                depsBetweenPastedTasks = deps.Where(x => copiedTaskUIDs.Contains(_mph.GetTaskUID(x.To))).ToList();
            }

            // Link tasks outside the copied tasks first in order to avoid scheduling issues
            foreach (TaskDependency dep in depsOutsidePastedTasks)
            {
                if (depDir == MSPDependencyDirection.Predecessor)
                {
                    pastedTask.LinkPredecessorsAndTriggerEvent(dep.From, dep.Type, dep.LagString(), _ea);
                }
                else
                {
                    pastedTask.LinkSuccessorsAndTriggerEvent(dep.To, dep.Type, dep.LagString(), _ea);
                }
            }

            foreach (TaskDependency dep in depsBetweenPastedTasks)
            {
                Task depTask = null;
                if (depDir == MSPDependencyDirection.Predecessor)
                {
                    // The partner's pasted copy is found by comparing task UIDs against the map's
                    // copied keys.
                    depTask = pasteMap
                        .Where(x => _mph.GetTaskUID(x.Key) == _mph.GetTaskUID(dep.From)).FirstOrDefault().Value;
                    pastedTask.LinkPredecessorsAndTriggerEvent(depTask, dep.Type, dep.LagString(), _ea);
                }
                else
                {
                    depTask = pasteMap
                        .Where(x => _mph.GetTaskUID(x.Key) == _mph.GetTaskUID(dep.To)).FirstOrDefault().Value;
                    pastedTask.LinkSuccessorsAndTriggerEvent(depTask, dep.Type, dep.LagString(), _ea);
                }
            }
        }

        /// <summary>
        /// Only drops the references held here; the Project application itself is not closed.
        /// </summary>
        public void Dispose()
        {
            _prjApp = null;
            CopiedTasks = null;
        }


        /// <summary>
        /// Loads the Enterprise Fields from registry.
        /// </summary>
        /// <param name="fieldType"></param>
        public static List<IMSPEnterpriseField> GetSavedEnterpriseFields(PjFieldType fieldType = PjFieldType.pjTask)
        {
            // get enterprise fields
            var retFields = new List<IMSPEnterpriseField>();
            // Unlike the instance method, this reads the shared settings path, filters by entity
            // type rather than department, adds no legacy CSV fields and does not deduplicate.
            var _ssiApp = ContainerLocator.Container.Resolve<IAldeTix>();
            var _mspApp = ContainerLocator.Container.Resolve<IMSPApp>();
            var eFields = RegistryHelper.GetRegistryKeyValue<String>(_ssiApp.BaseRegistryPath + @"\Default Settings\Enterprise Fields", REG_KEY_NAME, string.Empty);
            if (!string.IsNullOrWhiteSpace(eFields))
            {
                var mspEFields = new List<MSPEnterpriseFieldModel>();
                mspEFields = JsonConvert.DeserializeObject<List<MSPEnterpriseFieldModel>>(eFields);
                if (mspEFields.Any())
                {
                    // Keeps only models whose stored entity type equals fieldType; with the
                    // default pjTask, resource and project fields are dropped.
                    mspEFields = mspEFields.Where(ef => (PjFieldType)ef.EntityType == fieldType).ToList();
                    foreach (var eField in mspEFields)
                    {
                        try
                        {
                            // An unresolvable name or a non-enterprise field object throws, and
                            // the entry is skipped by the empty catch.
                            var fieldConstVal = _mspApp.Application.FieldNameToFieldConstant2(eField.FieldName, fieldType);
                            var o = MSPField.FromFieldConstant(fieldConstVal, _mspApp.Application);
                            var ef = (IMSPEnterpriseField)o;
                            ef.DataType = (MSPFieldDataType)eField.DataType;
                            ef.Department = eField.Department;
                            retFields.Add(ef);
                        }
                        catch (Exception e) { }
                    }
                }
            }

            return retFields;
        }

        /// <summary>
        /// Loads the Enterprise Fields model from registry.
        /// </summary>
        public static List<MSPEnterpriseFieldModel> GetSavedEnterpriseFieldModels()
        {
            // get enterprise fields
            var mspEFields = new List<MSPEnterpriseFieldModel>();
            // Returns the stored models unfiltered, or an empty list when the value is blank.
            var _ssiApp = ContainerLocator.Container.Resolve<IAldeTix>();
            var eFields = RegistryHelper.GetRegistryKeyValue<String>(_ssiApp.BaseRegistryPath + @"\Default Settings\Enterprise Fields", REG_KEY_NAME, string.Empty);
            if (!string.IsNullOrWhiteSpace(eFields))
            {
                mspEFields = JsonConvert.DeserializeObject<List<MSPEnterpriseFieldModel>>(eFields);
            }

            return mspEFields;
        }

        /// <summary>
        /// Saves the enterprise fields model to registry
        /// </summary>
        /// <param name="enterpriseFields"></param>
        /// <returns></returns>
        public static bool SaveEnterpriseFields(List<MSPEnterpriseFieldModel> enterpriseFields)
        {
            // Unlike SaveEnterpriseFieldsList, this neither deduplicates nor raises
            // EnterpriseFieldsChanged. An empty list is stored as an empty string, and null
            // returns false without writing.
            var retVal = false;
            var _ssiApp = ContainerLocator.Container.Resolve<IAldeTix>();
            var path = _ssiApp.BaseRegistryPath + @"\Default Settings\Enterprise Fields";
            if (enterpriseFields != null)
            {
                var sVal = string.Empty;
                if (enterpriseFields.Any())
                {
                    sVal = JsonConvert.SerializeObject(enterpriseFields);
                }
                RegistryHelper.SaveRegistryKeyValue(path, REG_KEY_NAME, sVal);
                retVal = true;
            }

            return retVal;
        }

        /// <summary>
        /// Loads the Enterprise departments from registry.
        /// </summary>
        public static List<string> GetSavedEnterpriseDepartments()
        {
            // get enterprise fields
            var retDepartments = new List<string>();
            var _ssiApp = ContainerLocator.Container.Resolve<IAldeTix>();
            var eDept = RegistryHelper.GetRegistryKeyValue<String>(_ssiApp.BaseRegistryPath + @"\Default Settings\Enterprise Fields", "Departments", string.Empty);
            if (!string.IsNullOrWhiteSpace(eDept))
            {
                retDepartments = JsonConvert.DeserializeObject<List<string>>(eDept);
            }

            return retDepartments;
        }

        /// <summary>
        /// Saves the enterprise departments to registry
        /// </summary>
        /// <param name="Departments"></param>
        /// <returns></returns>
        public static bool SaveEnterpriseDepartments(List<string> Departments)
        {
            var retVal = false;
            // A null or empty list returns false and leaves any stored departments unchanged.
            if (Departments != null && Departments.Any())
            {
                var _ssiApp = ContainerLocator.Container.Resolve<IAldeTix>();
                var path = _ssiApp.BaseRegistryPath + @"\Default Settings\Enterprise Fields";
                var sVal = JsonConvert.SerializeObject(Departments);
                RegistryHelper.SaveRegistryKeyValue(path, "Departments", sVal);
                retVal = true;
            }

            return retVal;
        }

        public static String GetSavedCurrentDepartment()
        {
            var _ssiApp = ContainerLocator.Container.Resolve<IAldeTix>();
            // Reads the same per-user CurrentDepartment value the instance members write,
            // defaulting to "None".
            String savedCurrentDepartment =
                RegistryHelper.GetRegistryKeyValue<String>(REG_PATH + "\\", "CurrentDepartment", "None");
            return savedCurrentDepartment;
        }

        public static MSPEnterpriseFieldModel ModelFromField(IMSPEnterpriseField efield)
        {
            // Returns null for a null field. The data type is cast between two enums, so their
            // numeric values must line up.
            if (efield != null)
            {
                return new MSPEnterpriseFieldModel()
                {
                    FieldName = efield.Name,
                    Department = efield.Department,
                    DataType = (EnterpriseFieldDataType)efield.DataType,
                    EntityType = efield.EntityType
                };
            }
            return null;
        }


        /// <summary>
        /// Waits for the current project to finish publishing
        /// </summary>
        /// <param name="projectName"></param>
        /// <param name="serverUrl"></param>
        /// <returns></returns>
        public static Task<JobState> WaitForProjectPublishAsync(string projectName, string serverUrl)
        {
            // Runs the blocking wait on a thread-pool thread.
            return System.Threading.Tasks.Task.Run(() => WaitForProjectToFinishPublishing(projectName, serverUrl));
        }

        /// <summary>
        /// Waits for the current project to finish publishing
        /// </summary>
        /// <param name="projectName"></param>
        /// <param name="serverUrl"></param>
        public static JobState WaitForProjectToFinishPublishing(string projectName, string serverUrl)
        {
            // Finds the published project by exact, case-sensitive name, then its first
            // ProjectPublish queue job, and waits up to 300 seconds for it. It returns Failed when
            // no project or job is found, or when an exception occurs; exceptions are logged
            // rather than thrown.
            var _ssiLogger = ContainerLocator.Container.Resolve<ISSILogger>();
            var result = JobState.Failed;
            using (var serverContext = new ProjectContext(serverUrl))
            {
                try
                {
                    // Both queries share one context, so a cookie handler attached during the
                    // first fallback is already in place for the second.
                    var pubProjs = QueryPWA(serverContext, () => serverContext.LoadQuery(serverContext.Projects));
                    var pubPrj = pubProjs.Where(p => p.Name == projectName).FirstOrDefault();
                    if (pubPrj != null)
                    {
                        var queueJob = QueryPWA(serverContext, () => serverContext.LoadQuery(pubPrj.QueueJobs)).Where(qJ => qJ.MessageType == QueueMsgType.ProjectPublish).FirstOrDefault();
                        if (queueJob != null)
                        {
                            // The returned state is passed back as the method result; only Success
                            // is logged as completed.
                            result = serverContext.WaitForQueue(queueJob, 300);
                            if (result == JobState.Success)
                                _ssiLogger.Log($"published completed.");
                            else
                                _ssiLogger.Log($"publish did not complete");
                        }

                    }

                }
                catch (Exception e)
                {
                    _ssiLogger.Log(e.Message);
                    _ssiLogger.Log(e.StackTrace);
                }
            }

            return result;
        }
    }
}
