/*
 * Extension methods that wrap Microsoft Project COM objects in common tasks: selecting a task,
 * pausing and resuming screen updates and calculation, copying COM collections into .NET lists and
 * arrays, and reading or writing custom fields and document properties. Many methods first need
 * the owning Project Application, and each GetApplication overload falls back to
 * MSPUtilities.GetMSPProjectApplication when the object cannot supply one. Project membership is
 * decided by comparing names with the .mpp extension removed, through NameWithoutExtension,
 * FullNameWithoutExtension and ProjectWithoutExtension. OptimizeStart and OptimizeEnd are meant to
 * bracket bulk work, with OptimizeStart storing the current calculation mode on the IMSPApp before
 * anything is turned off.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;

using Microsoft.Office.Interop.MSProject;

using MSProjectUtilities;
using MSProjectUtilities.Multi_Project;

using CyraVik.Common.FileServices;

namespace MSProjectUtilities
{
    public static class ExtentionMethods
    {
        /// <summary>
        /// Selects the task in the active view by finding it on the Unique ID column. When a helper
        /// is passed, its UID is used instead of the task's own UniqueID, so that tasks inside an
        /// integrated multi-project file are matched by the ID the combined view shows.
        /// </summary>
        public static void Select(this Task t, IIntegratedProjectHelper integratedProjectHelper = null)
        {
            if (t != null)
            {
                try
                {
                    int taskUID;
                    if(integratedProjectHelper != null)
                    {
                        taskUID = integratedProjectHelper.GetTaskUID(t);
                    } else
                    {
                        taskUID = t.UniqueID;
                    } 

                    Microsoft.Office.Interop.MSProject.Application pjApp = t.GetApplication();
                    // If the first Find fails, for example because a filter or collapsed outline
                    // hides the row, ShowAll clears the group view without showing messages and
                    // the search runs once more.
                    if (!pjApp.Find("Unique ID", "Equals", taskUID, Type.Missing, Type.Missing, Type.Missing, Type.Missing))
                    {
                        pjApp.ActiveProject.ShowAll(true, false);
                        pjApp.Find("Unique ID", "Equals", taskUID, Type.Missing, Type.Missing, Type.Missing, Type.Missing);

                    }
                }
                catch (Exception)
                {
                    throw;
                }
            }
        }

        /// <summary>
        /// Call before bulk edits and pair with OptimizeEnd. The current Calculation mode is stored
        /// first, before anything is switched off. The window is activated with the third argument
        /// false and then true. Each attempt has its own try block, so if the first attempt throws,
        /// the second still runs. All errors are swallowed.
        /// </summary>
        public static void OptimizeStart(this IMSPApp prjApp)
        {
            if (prjApp != null)
            {
                prjApp.SavedCalucationValue = prjApp.Application.Calculation;
                try
                {
                    prjApp.Application.WindowActivate(Type.Missing, Type.Missing, false);
                    MSPUtilities.SetScreenUpdatingAndCalculation(false, prjApp);
                }
                catch (Exception)
                { }
                try
                {
                    prjApp.Application.WindowActivate(Type.Missing, Type.Missing, true);
                    MSPUtilities.SetScreenUpdatingAndCalculation(false, prjApp);
                }
                catch (Exception)
                { }
            }
        }

        /// <summary>
        /// Undoes OptimizeStart by turning screen updating and calculation back on. It uses the
        /// same two activate-and-set attempts, each of which ignores its own errors.
        /// </summary>
        public static void OptimizeEnd(this IMSPApp prjApp)
        {
            if (prjApp != null)
            {
                try
                {
                    prjApp.Application.WindowActivate(Type.Missing, Type.Missing, false);
                    MSPUtilities.SetScreenUpdatingAndCalculation(true, prjApp);
                }
                catch (Exception)
                { }

                try
                {
                    prjApp.Application.WindowActivate(Type.Missing, Type.Missing, true);

                    MSPUtilities.SetScreenUpdatingAndCalculation(true, prjApp);
                }
                catch (Exception)
                { }
            }
        }

        /// <summary>
        /// Copies the COM Tasks collection into a List in enumeration order, with entries kept as
        /// they are. A null collection yields an empty list, not null.
        /// </summary>
        public static IList<Task> ToIList(this Tasks Tasks)
        {
            List<Task> lst = new List<Task>();
            if (Tasks != null)
            {
                foreach (Task t in Tasks)
                {
                    lst.Add(t);
                }
            }
            return lst;
        }

        public static IList<TaskDependency> ToIList(this TaskDependencies TaskDependencies)
        {
            List<TaskDependency> lst = new List<TaskDependency>();

            foreach (TaskDependency t in TaskDependencies)
            {
                lst.Add(t);
            }
            return lst;
        }

        /// <summary>
        /// COM collections are indexed from 1, so array slot idx reads item idx+1. For example,
        /// Count 3 fills slots 0..2 from items 1..3.
        /// </summary>
        public static TaskDependency[] ToArray(this TaskDependencies TaskDependencies)
        {
            TaskDependency[] lst = new TaskDependency[TaskDependencies.Count];

            for (int idx = 0; idx < TaskDependencies.Count; idx++)
            {
                lst[idx] = TaskDependencies[idx + 1];
            }
            return lst;
        }

        /// <summary>
        /// Returns the DescriptionAttribute text of the field whose name equals source.ToString(),
        /// or ToString() itself when there is no such attribute. This assumes source is a single
        /// named enum member, because the field is looked up by that exact name.
        /// </summary>
        public static string DescriptionAttr<T>(this T source)
        {
            DescriptionAttribute[] attributes = (DescriptionAttribute[])source.GetType().GetField(source.ToString()).GetCustomAttributes(typeof(DescriptionAttribute), false);
            if (attributes != null && attributes.Length > 0)
                return attributes[0].Description;
            else
                return source.ToString();
        }

        /// <summary>
        /// Finds the open Project that holds the task by comparing names with .mpp removed. Each
        /// top-level project is checked first, then the source projects of its direct subprojects,
        /// one level deep. Returns null for a null task or when nothing matches.
        /// </summary>
        public static Project ProjectObject(this Task PrjTask)
        {
            if (PrjTask != null)
            {
                foreach (Project p in PrjTask.GetApplication().Projects)
                {
                    if (IsTaskInProject(p, PrjTask))
                    {
                        return p;
                    }
                    else
                    {
                        if (p.Subprojects.Count > 0)
                        {
                            foreach (Subproject sProject in p.Subprojects)
                            {
                                if (IsTaskInProject(sProject.SourceProject, PrjTask))
                                {
                                    return sProject.SourceProject;
                                }
                            }
                        }
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// A match is found when the task's Project string, without .mpp, equals either the
        /// project's short Name or its FullName, both without .mpp.
        /// </summary>
        private static bool IsTaskInProject(Project prj, Task t)
        {
            string tmpProjectName;
            string prjname = t.ProjectWithoutExtension();

            string tmpProjectFullName;
            tmpProjectName = prj.NameWithoutExtension();
            tmpProjectFullName = prj.FullNameWithoutExtension();
            if ((tmpProjectName == prjname || tmpProjectFullName == prjname))
            {
                return true;
            }
            return false;
        }

        public static void ShowAll(this Project Prj, bool ClearGroupView = false, bool DisplayMessages = true)
        {
            if (Prj != null)
            {
                MSPUtilities.ShowAll(Prj, ClearGroupView, DisplayMessages);
            }
        }

        /// <summary>
        /// Copies the subprojects into an array, giving a snapshot that can be used outside COM
        /// enumeration.
        /// </summary>
        public static Subproject[] ToArray(this Subprojects subprojects)
        {
            List<Subproject> lst = new List<Subproject>();
            foreach (Subproject sProject in subprojects)
            {
                lst.Add(sProject);
            }
            return lst.ToArray();
        }

        /// <summary>
        /// Converts a task field name such as Text1 to its field constant, then reads any custom
        /// name the user gave it. If Text1 were renamed Owner, this returns Owner. A blank custom
        /// name, or any failure such as an unknown field name, returns FieldBaseName unchanged.
        /// </summary>
        public static string GetFieldCustomName(this Microsoft.Office.Interop.MSProject.Application PrjApp, string FieldBaseName)
        {
            try
            {
                PjField pjf = (PjField)0;
                pjf = PrjApp.FieldNameToFieldConstant(FieldBaseName, PjFieldType.pjTask);
                string fldCustomName = PrjApp.CustomFieldGetName((PjCustomField)pjf);

                if (string.IsNullOrWhiteSpace(fldCustomName))
                {
                    return FieldBaseName;
                }
                else
                {
                    return fldCustomName;
                }
            }
            catch (Exception)
            {
                return FieldBaseName;
            }
        }

        /// <summary>
        /// Adds a string document property with the given default value only when no property of
        /// that name exists. Existing values are never overwritten. The scan counts down from Count
        /// to 1 because the property collection is indexed from 1.
        /// </summary>
        public static void AddCustomProperty(this Project Prj, string propName, string defaultValue)
        {
            dynamic oPrjCustomDoc = null;
            try
            {
                oPrjCustomDoc = Prj.CustomDocumentProperties;
                bool existNew = false;

                for (int idx = oPrjCustomDoc.Count; idx > 0; idx--)
                {
                    if (oPrjCustomDoc[idx].Name == propName)
                    {
                        existNew = true;
                        break;
                    }
                }
                if (!existNew)
                {
                    // The arguments are name, LinkToContent false, type string, value, and
                    // LinkSource. The COM reference is released in the finally block whether or
                    // not the add succeeds.
                    oPrjCustomDoc.Add(propName, false,
                        Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, defaultValue, false);
                }
            }
            finally
            {

                Marshal.ReleaseComObject(oPrjCustomDoc);
            }
        }

        /// <summary>
        /// Looks up the property by name and writes its value. It does not create the property, so
        /// AddCustomProperty should have run first for new names.
        /// </summary>
        public static void SetCustomProperty(this Project Prj, string propName, string newValue)
        {
            dynamic oPrjCustomDoc = null;
            try
            {
                oPrjCustomDoc = Prj.CustomDocumentProperties;
                oPrjCustomDoc[propName].Value = newValue;
            }
            finally
            {
                Marshal.ReleaseComObject(oPrjCustomDoc);
            }
        }

        /// <summary>
        /// Returns the named property's value as a string, through ToString on whatever the
        /// property holds.
        /// </summary>
        public static string GetCustomProperty(this Project Prj, string propName)
        {
            dynamic oPrjCustomDoc = null;
            try
            {
                oPrjCustomDoc = Prj.CustomDocumentProperties;
                return oPrjCustomDoc[propName].Value.ToString();
            }
            finally
            {
                Marshal.ReleaseComObject(oPrjCustomDoc);
            }
        }


        /// <summary>
        /// Builds an MSPLocalField from the field's built-in name and its custom name. When the
        /// field has no custom name, an empty string is passed instead.
        /// </summary>
        public static IDisplayableMSPField GetMSPField(this Project Prj, PjField pjField)
        {
            Microsoft.Office.Interop.MSProject.Application PrjApp = ((_IProjectDoc)Prj).GetApplication();
            PrjApp.FieldConstantToFieldName(pjField);

            string fldCustomName = PrjApp.CustomFieldGetName((PjCustomField)pjField);
            if (string.IsNullOrWhiteSpace(fldCustomName))
                fldCustomName = string.Empty;
            return new MSPLocalField(PrjApp.FieldConstantToFieldName(pjField), fldCustomName);
        }

        /// <summary>
        /// This overload and the four that follow share the same logic. They read the object's
        /// Application property, and if that throws or returns null, they fall back to
        /// MSPUtilities.GetMSPProjectApplication. Callers can therefore still get an Application
        /// from an object whose Application property fails.
        /// </summary>
        public static Microsoft.Office.Interop.MSProject.Application GetApplication(this _IProjectDoc pjThing)
        {
            Microsoft.Office.Interop.MSProject.Application TaskApplication;

            try
            {
                TaskApplication = pjThing.Application;
            }
            catch (Exception)
            {
                TaskApplication = null;
            }

            if (TaskApplication == null)
            {
                TaskApplication = MSPUtilities.GetMSPProjectApplication();
            }

            return TaskApplication;
        }

        public static Microsoft.Office.Interop.MSProject.Application GetApplication(this Calendar pjThing)
        {
            Microsoft.Office.Interop.MSProject.Application TaskApplication;

            try
            {
                TaskApplication = pjThing.Application;
            }
            catch (Exception)
            {
                TaskApplication = null;
            }

            if (TaskApplication == null)
            {
                TaskApplication = MSPUtilities.GetMSPProjectApplication();
            }

            return TaskApplication;
        }

        public static Microsoft.Office.Interop.MSProject.Application GetApplication(this TaskDependency pjThing)
        {
            Microsoft.Office.Interop.MSProject.Application TaskApplication;

            try
            {
                TaskApplication = pjThing.Application;
            }
            catch (Exception)
            {
                TaskApplication = null;
            }

            if (TaskApplication == null)
            {
                TaskApplication = MSPUtilities.GetMSPProjectApplication();
            }

            return TaskApplication;
        }

        public static Microsoft.Office.Interop.MSProject.Application GetApplication(this Task pjThing)
        {
            Microsoft.Office.Interop.MSProject.Application TaskApplication;

            try
            {
                TaskApplication = pjThing.Application;
            }
            catch (Exception)
            {
                TaskApplication = null;
            }

            if (TaskApplication == null)
            {
                TaskApplication = MSPUtilities.GetMSPProjectApplication();
            }

            return TaskApplication;
        }

        public static Microsoft.Office.Interop.MSProject.Application GetApplication(this Window pjThing)
        {
            Microsoft.Office.Interop.MSProject.Application TaskApplication;

            try
            {
                TaskApplication = pjThing.Application;
            }
            catch (Exception)
            {
                TaskApplication = null;
            }

            if (TaskApplication == null)
            {
                TaskApplication = MSPUtilities.GetMSPProjectApplication();
            }

            return TaskApplication;
        }

        /// <summary>
        /// The remainder after dividing by BASE_UID_SEED recovers the task's UID in its source
        /// file. With the seed noted beside the line, UniqueID 0x400012 gives 0x12. A null task
        /// gives 0.
        /// </summary>
        public static int GetSourceUID(this Task t)
        {
            if (t != null)
            {
                return t.UniqueID % MultiProject.MSPIntegratedProjectHelper.BASE_UID_SEED; // 0x400000
            }

            return 0;
        }

        /// <summary>
        /// Returns an empty string for a null project, which IsTaskInProject then compares like any
        /// other name.
        /// </summary>
        public static string NameWithoutExtension(this Project p)
        {
            if (p != null)
            {
                return FileHelper.GetFileNameWithoutExtension(p.Name, ".mpp");
            }
            return string.Empty;
        }

        public static string FullNameWithoutExtension(this Project p)
        {
            if (p != null)
            {
                return FileHelper.GetFileNameWithoutExtension(p.FullName, ".mpp");
            }
            return string.Empty;
        }

        public static string ProjectWithoutExtension(this Task t)
        {
            if (t != null)
            {
                return FileHelper.GetFileNameWithoutExtension(t.Project, ".mpp");
            }
            return string.Empty;
        }


        /// <summary>
        /// Lists the native UIDs of predecessors that live in other files. Internal links are left
        /// out.
        /// </summary>
        public static List<int> GetExternalPredecessorsNativeUIDList(this Task t)
        {
            return GetExternalLinksUIDList(t, true);
        }

        public static List<int> GetExternalSuccessorsNativeUIDList(this Task t)
        {
            return GetExternalLinksUIDList(t, false);
        }

        /// <summary>
        /// Splits the UniqueIDPredecessors or UniqueIDSuccessors text on commas and keeps only
        /// entries containing .mpp, which mark external links. An empty link string splits into one
        /// empty entry, which is skipped.
        /// </summary>
        private static List<int> GetExternalLinksUIDList(Task t, bool getPredecessors)
        {
            List<int> lst = new List<int>();

            if (t != null)
            {
                string[] links;

                if (getPredecessors)
                {
                    links = t.UniqueIDPredecessors.Split(',');
                }
                else
                {
                    links = t.UniqueIDSuccessors.Split(',');
                }

                foreach (string link in links)
                {
                    if (link.ToString().Contains(".mpp"))
                    {
                        // Only the text after the last directory separator, the file name plus the
                        // linked ID, is passed to GetDependencyIDInt to extract the number.
                        string tmp = link.ToString().Split(Path.DirectorySeparatorChar).Last();
                        lst.Add(MSPUtilities.GetDependencyIDInt(tmp));
                    }
                }
            }
            return lst;
        }

        /// <summary>
        /// Tests writability on the first non-summary task only, by reading the field's text and
        /// writing the same text back. Success means the field is writable, and the data is left
        /// unchanged. An exception means it is not. A null project, or one with no non-summary
        /// task, returns false.
        /// </summary>
        public static bool IsFieldWritable(this Project prj, PjField prjField)
        {
            if (prj != null)
            {
                foreach (Task t in prj.Tasks)
                {
                    if (t != null)
                    {
                        if (t.Summary == false)
                        {
                            string saveText = t.GetField(prjField);
                            try
                            {
                                t.SetField(prjField, saveText);
                                return true;
                            }
                            catch (Exception)
                            {
                                return false;
                            }
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Finds the top-level window owned by this process whose title equals the Project
        /// application's caption. The method therefore expects to run inside the Project process.
        /// If none matches, it falls back to the process's main window handle, wrapped in an
        /// MSPWindow.
        /// </summary>
        public static IWin32Window GetActiveWindow(this Window PrjWindow)
        {
            string pjAppWindowCaption = PrjWindow.GetApplication().Caption;
            int thisProcessID = System.Diagnostics.Process.GetCurrentProcess().Id;
            IntPtr thisHandle;
            uint WindowProcessID;
            Dictionary<IntPtr, string> openWinds = OpenWindowGetter.GetOpenWindows();
            foreach (KeyValuePair<IntPtr, string> win in openWinds)
            {
                OpenWindowGetter.GetWindowThreadProcessId(win.Key, out WindowProcessID);
                if (WindowProcessID == (uint)thisProcessID && win.Value == pjAppWindowCaption)
                {
                    thisHandle = win.Key;
                    return new MSPWindow((int)thisHandle);
                }
            }
            thisHandle = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle;
            return new MSPWindow((int)thisHandle);
        }

        /// <summary>
        /// Re-applies the view now shown in the lower pane, by its own name, so that the pane is
        /// rebuilt.
        /// </summary>
        public static void RepaintLowerPane(this Microsoft.Office.Interop.MSProject.Application prjApp)
        {
            prjApp.ViewApplyEx(prjApp.ActiveWindow.BottomPane.View().Name, Type.Missing, Type.Missing, 1, PjViewType.pjViewUndefined);
        }

        public static bool IsProjectServer(this Microsoft.Office.Interop.MSProject.Application prjApp)
        {
            if (prjApp != null)
            {
                try
                {
                    PjProfileType tst = prjApp.Profiles.ActiveProfile.Type;
                    PjConnectionState state = prjApp.Profiles.ActiveProfile.ConnectionState;

                }
                catch (Exception)
                { }
            }
            return true;

        }
    }
}
