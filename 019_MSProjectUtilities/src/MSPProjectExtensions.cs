using Microsoft.Office.Core;
using Microsoft.Office.Interop.MSProject;
using Exception = System.Exception;
using Microsoft.Vbe.Interop;
using MSProjectUtilities;
using MSProjectUtilities.Fields;
using Newtonsoft.Json;
using CyraVik.Common.FileServices;
using CyraVik.Common.ProgressIndication;
using CyraVik.Common.TextServices;
using System;
using System.Collections.Generic;
using System.Linq;
using static MSProjectUtilities.MSPApplicationUtilities;

namespace MSProjectUtilities
{
    public static class MSPProjectExtensions
    {
        public static Project[] ToArray(this Projects projects)
        {
            Project[] arr = new Project[projects.Count];

            for (int i = 0; i < projects.Count; i++)
            {
                // Office collections are 1-based, so element i+1 goes into slot i. For three
                // projects, slots 0..2 get projects[1]..projects[3].
                arr[i] = projects[i+1];
            }

            return arr;
        }

        /// <summary>
        /// Checks if a custom property exists
        /// </summary>
        /// <param name="prj">This is the project or task that is being modified by the function.</param>
        /// <param name="propName">Name of the custom property you would like to check for existance</param>
        /// <returns>A bool that reflects if the property exists</returns>
        public static bool DoesCustomPropertyExist(this Project prj, string propName)
        {
            if (prj == null) { return false; }

            dynamic docProps = null;

            try
            {
                docProps = prj.CustomDocumentProperties;
            }
            catch
            {
                return false;
            }

            if (docProps == null) { return false; }

            // Items are looked up by a 1-based index, so the loop runs from Count down to 1. An
            // empty collection skips the loop and returns false.
            for (int i = docProps.Count; i > 0; i--)
            {
                if (docProps[i].Name == propName)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Adds a custom property to the file
        /// </summary>
        /// <param name="This">This is the project or task that is being modified by the function.</param>
        /// <param name="PropName">Name of the property you would like to check for</param>
        /// <param name="DefaultValue">This is the default value for a new custom property</param>
        public static void AddCustomProperty(this Project prj, string propName, object defaultValue)
        {

            if (prj == null) { return; }

            try
            {
                DocumentProperties customProperties = prj.CustomDocumentProperties;

                // Check for existance
                if (DoesCustomPropertyExist(propName, customProperties)) { return; }

                MsoDocProperties propType = GetDocPropType(defaultValue);
                object val = ConvertPropertyValueForSet(defaultValue, propType);
                customProperties.Add(propName, false, propType, val, false);

            }
            catch
            {
                // Something went wrong. Do not throw an exception if it fails.
                return;
            }
        }

        private static bool DoesCustomPropertyExist(string propName, DocumentProperties properties)
        {
            for (int i = properties.Count; i > 0; i--)
            {
                if (properties[i].Name == propName)
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Get the value from file
        /// </summary>
        /// <typeparam name="T">TextKeepers the return type.</typeparam>
        /// <param name="This">This is the project or task that is being modified by the function.</param>
        /// <param name="PropName">Name of the custom property you are trying to get</param>
        /// <param name="DefaultValue">The default value for that custom property</param>
        /// <returns>Value that is retrieved from the project</returns>
        public static T GetCustomProperty<T>(this Project prj, string propName, T defaultValue)
        {
            // The cast assumes the fallback returns a T. The default value is a T by signature,
            // and each branch of ConvertStoredValue returns targetType.
            return (T)GetCustomProperty(prj, propName, defaultValue, typeof(T));
        }

        /// <summary>
        /// Get the value from file
        /// </summary>
        /// <param name="This">This is the project or task that is being modified by the function.</param>
        /// <param name="PropName">Name of the custom property you are trying to get</param>
        /// <param name="DefaultValue">The default value for that custom property</param>
        /// <returns>Value that is retrieved from the project</returns>
        public static object GetCustomProperty(this Project prj, string propName, object defaultValue, Type targetType)
        {
            if (prj == null) { return defaultValue; }

            Object ret;
            DocumentProperties customProperties = null;
            dynamic docProp = null;

            try
            {
                customProperties = prj.CustomDocumentProperties;

                //Obtain the Custom Doc Property Value
                docProp = customProperties[propName];
                // The value is read back through its string form, so every stored type must
                // survive ToString and be parseable by ConvertStoredValue. A missing name makes
                // the indexer throw, and the catch below then returns the default.
                ret = ConvertStoredValue(docProp.Value.ToString(), defaultValue, targetType);

            }
            catch
            {
                // The property does not exist or could not be read, so fall back to the default.
                ret = defaultValue;
            }

            return ret;
        }

        private static object ConvertStoredValue(string val, object defaultValue, Type targetType)
        {
            if (targetType == typeof(string))
            {
                return val;
            }
            if (targetType == typeof(bool) && bool.TryParse(val, out bool boolValue))
            {
                return boolValue;
            }
            else if (targetType == typeof(byte) && byte.TryParse(val, out byte byteValue))
            {
                return byteValue;
            }
            else if (targetType == typeof(sbyte) && sbyte.TryParse(val, out sbyte sbyteValue))
            {
                return sbyteValue;
            }
            else if (targetType == typeof(short) && short.TryParse(val, out short shortValue))
            {
                return shortValue;
            }
            else if (targetType == typeof(ushort) && ushort.TryParse(val, out ushort ushortValue))
            {
                return ushortValue;
            }
            else if (targetType == typeof(int) && int.TryParse(val, out int intValue))
            {
                return intValue;
            }
            else if (targetType == typeof(uint) && uint.TryParse(val, out uint uintValue))
            {
                return uintValue;
            }
            else if (targetType == typeof(long) && long.TryParse(val, out long longValue))
            {
                return longValue;
            }
            else if (targetType == typeof(ulong) && ulong.TryParse(val, out ulong ulongValue))
            {
                return ulongValue;
            }
            else if (targetType == typeof(float) && float.TryParse(val, out float floatValue))
            {
                return floatValue;
            }
            else if (targetType == typeof(double) && double.TryParse(val, out double doubleValue))
            {
                return doubleValue;
            }
            else if (targetType == typeof(decimal) && decimal.TryParse(val, out decimal decimalValue))
            {
                return decimalValue;
            }
            else if (targetType == typeof(char) && char.TryParse(val, out char charValue))
            {
                return charValue;
            }
            else if (targetType == typeof(IntPtr) && long.TryParse(val, out long longIntPtrValue))
            {
                return new IntPtr(longIntPtrValue);
            }
            else if (targetType == typeof(UIntPtr) && ulong.TryParse(val, out ulong ulongUIntValue))
            {
                return new UIntPtr(ulongUIntValue);
            }
            else if (targetType == typeof(DateTimeOffset) && DateTimeOffset.TryParse(val, out DateTimeOffset datetimeOffsetValue))
            {
                return datetimeOffsetValue;
            }
            else if (targetType == typeof(TimeSpan) && TimeSpan.TryParse(val, out TimeSpan timeSpan))
            {
                return timeSpan;
            }
            else if (targetType == typeof(Guid) && Guid.TryParse(val, out Guid guidValue))
            {
                return guidValue;
            }
            else if (targetType == typeof(DateTime) && DateTime.TryParse(val, out DateTime dateTimeValue))
            {
                return dateTimeValue;
            }
            else if (targetType.IsEnum)
            {
                if (int.TryParse(val, out int enumValue))
                {
                    return Enum.ToObject(targetType, enumValue);
                }
                else
                {
                    return Enum.Parse(targetType, val);
                }
            }
            else
            {
                // Non-primitive types round-trip through JSON because ConvertPropertyValueForSet
                // stored them as serialized strings.
                return JsonConvert.DeserializeObject(val, targetType); //default to the json conversion
            }
        }

        /// <summary>
        /// Delete a custome property froe a project.
        /// </summary>
        /// <param name="Prj">This is the project that is being modified by the function.</param>
        /// <param name="PropName">This is the name of the custom project that you wish to delete.</param>
        public static void DeleteCustomProperty(this Project Prj, string propName)
        {
            if (Prj == null)
            {
                return;
            }

            try
            {
                DocumentProperties CustomProps = Prj.CustomDocumentProperties;
                CustomProps[propName].Delete();
            }
            catch
            {
                // The property does not exist.
                return;
            }
        }

        /// <summary>
        /// Set custom property inside of a file
        /// </summary>
        /// <param name="Prj">This is the project that is being modified by the function.</param>
        /// <param name="propName">This is the name of the custom project that you wish to set.</param>
        /// <param name="newValue">This is the new value that you wish to set.</param>
        public static void SetCustomProperty(this Project Prj, string propName, object newValue)
        {
            if (Prj == null) { return; }
            if (newValue == null) { return; }

            DocumentProperties CustomProps = null;

            try
            {
                CustomProps = Prj.CustomDocumentProperties;

                MsoDocProperties propType = GetDocPropType(newValue);

                // Throws when the property is absent, so the catch makes this a silent no-op: this
                // method only updates an existing property and never creates one. A value whose
                // stored type differs from the new value's type is also left unchanged, so an int
                // property cannot be overwritten with a double.
                if(CustomProps[propName].Type == propType)
                {
                    object val = ConvertPropertyValueForSet(newValue, propType);
                    CustomProps[propName].Value = val;
                }

            }
            catch
            {
                //Something went wrong.  
                return;
            }


        }

        private static object ConvertPropertyValueForSet(object val, MsoDocProperties propType)
        {
            Type valType = val.GetType();

            // Office custom properties hold only string, number, float, boolean and date values,
            // so any other type is stored as its JSON text.
            if(propType == MsoDocProperties.msoPropertyTypeString && valType != typeof(string))
            {
                return JsonConvert.SerializeObject(val);
            }
            // Enums are stored as their numeric value, matching GetDocPropType, which classes
            // enums as Number. On reading, ConvertStoredValue parses the integer back with
            // Enum.ToObject.
            if (valType.IsEnum)
                return (int)Enum.Parse(valType, val.ToString());

            return val;
        }

        private static MsoDocProperties GetDocPropType(object value)
        {
            if (value == null) { return MsoDocProperties.msoPropertyTypeString; }

            return GetDocPropType(value.GetType());
        }

        private static MsoDocProperties GetDocPropType(Type type)
        {

            // ulong, uint and long are also mapped to Number. Values outside the range of the
            // stored numeric type can fail on Add or Set, and those failures are swallowed by the
            // callers.
            if (type == typeof(byte) || type == typeof(sbyte) || 
                type == typeof(short) || type == typeof(ushort) || 
                type == typeof(int) || type == typeof(uint) || 
                type == typeof(long) || type == typeof(ulong) ||
                type.IsEnum)
            {
                return MsoDocProperties.msoPropertyTypeNumber;
            }
            else if (type == typeof(float) || type == typeof(double) || 
                type == typeof(decimal))
            {
                return MsoDocProperties.msoPropertyTypeFloat;
            }
            else if (type == typeof(bool))
            {
                return MsoDocProperties.msoPropertyTypeBoolean;
            }
            else if (type == typeof(DateTime))
            {
                return MsoDocProperties.msoPropertyTypeDate;
            }
            else
            {
                return MsoDocProperties.msoPropertyTypeString;
            }
        }

        /// <summary>
        /// Gets the meta data for the passed project
        /// NOTE - THIS OPERATION CAN TARGET THE APPLICATION.
        /// </summary>
        /// <param name="Prj">This is the project that is being modified by the function.</param>
        /// <param name="builtInDocProp">This is the built in doc property that you would like to get.</param>
        /// <returns>A string that is the data that is found in the built-in doc prop</returns>
        public static string GetBuiltInDocProperty(this Project Prj, MSPBuiltInDocProp builtInDocProp)
        {
            if (Prj == null) { return string.Empty; }
            dynamic bip = null;

            try
            {
                bip = Prj.BuiltinDocumentProperties;

                // The property is looked up by the enum member's Description attribute, so that
                // text must match the built-in property name exactly. A lookup or read failure
                // returns an empty string.
                var docProp = bip[CyraVik.Common.TextServices.ExtentionMethods.DescriptionAttr<MSPBuiltInDocProp>(builtInDocProp)];

                return docProp.Value.ToString();
            }
            catch
            {
                // Do not throw an exception.
                return string.Empty;
            }
        }

        /// <summary>
        /// Set the metadata fields for a file.
        /// NOTE - THIS OPERATION CAN TARGET THE APPLICATION
        /// </summary>
        /// <param name="Prj">This is the project that is being modified by the function.</param>
        /// <param name="builtInDocProp">The field that needs to be modified on the project.</param>
        /// <param name="newValue">The new value that you are setting in the field.</param>
        public static void SetBuiltInDocProperty(this Project Prj, MSPBuiltInDocProp builtInDocProp, string newValue)
        {
            if (Prj == null) { return; }
            dynamic bip = null;

            try
            {
                bip = Prj.BuiltinDocumentProperties;

                // The new value is written as a string, and failures are ignored, so the caller
                // cannot tell whether the write took effect.
                var docProp = bip[CyraVik.Common.TextServices.ExtentionMethods.DescriptionAttr<MSPBuiltInDocProp>(builtInDocProp)];

                docProp.Value = newValue;
            }
            catch {}
        }

        /// <summary>
        /// Deletes the macro that was passed as the MacroName from the passed project.
        /// </summary>
        /// <param name="prj">This is the project that is being modified by the function.</param>
        /// <param name="MacroName">Name of the macro that you would like to delete from the project.</param>
        public static void DeleteMacro(this Project prj, string MacroName)
        {
            if (prj != null)
            {
                VBProject vbp = prj.VBProject;

                int i = 0;
                vbext_ProcKind theKind;

                // Each component will have 1 our more modules.
                foreach (VBComponent vbc in vbp.VBComponents)
                {
                    // Code starts after the module's declaration section. Each step jumps a whole
                    // procedure, so i always lands on the next procedure's first line.
                    i = vbc.CodeModule.CountOfDeclarationLines + 1;

                    // We can page through the CountOfLines because each Proc will be a line and then 1 skipped, and we are skipping the
                    // Declaration lines because those can't be a Macro.
                    while (i <= vbc.CodeModule.CountOfLines)
                    {
                        // This function will give us the name of the macro (ProcName) and then we can use that name to find the count of the lines
                        // in the macro with CodeModule.ProcCountLines
                        string procName = vbc.CodeModule.get_ProcOfLine(i, out theKind);
                        // The line count has to be known before deleting, because DeleteLines
                        // removes exactly that many lines starting at i. Only the first procedure
                        // with a matching name is removed, and the method then returns.
                        int procLines = vbc.CodeModule.get_ProcCountLines(procName, theKind);

                        // Check the procName against what the user wants to find
                        if (procName == MacroName)
                        {
                            // Then delete the lines of the proc, starting at the current line.
                            vbc.CodeModule.DeleteLines(i, procLines);
                            return;
                        }

                        // Increment our position by the amount of lines in the proc.
                        i = i + procLines;
                    }
                }
            }
        }

        /// <summary>
        /// Get the name of the project without the file extension
        /// </summary>
        /// <param name="p">This is the project that is being modified by the function.</param>
        /// <returns></returns>
        public static string FullNameWithoutExtension(this Project p)
        {
            if (p == null) { return string.Empty; }
            return FileHelper.GetFilePathWithoutExtention(p.FullName, ".mpp");
        }

        /// <summary>
        /// Gets the parent application from the MSPDoc item.
        /// Includes some safety code.
        /// </summary>
        /// <param name="pjThing">The object in Project that might also have an application object.</param>
        /// <returns>Project application object.</returns>
        public static Application GetApplication(this _IProjectDoc pjThing)
        {
            Application app;

            try
            {
                // Reading Application can throw on a detached object. The fallback gets an
                // application instance instead of returning null.
                app = pjThing.Application;
            }
            catch (Exception ex)
            {
                // Most likely the error is that app object is null.
                app = null;
            }

            // If we could not find the application, just instantiate a new one.
            if (app == null)
            {
                app = GetMSPProjectApplication();
            }

            return app;
        }

        public static IMSPField GetMSPField(this Project Prj, PjField pjField)
        {
            Application app = Prj.GetApplication();

            string fieldName = app.FieldConstantToFieldName(pjField);
            // Baseline field constants are swapped for a corrected constant before the field
            // wrapper is built.
            if (fieldName.Contains("Baseline"))
            {
                pjField = MSPFieldHelper.GetCorrectedField(pjField);
            }

            return MSPField.FromFieldConstant(pjField, app);
        }

        /// <summary>
        /// Check if a project field for a task field or a resource field is writable.
        /// It is writable when we can write the existing value back to itself. 
        /// It is not writable when we get an exception.
        /// 
        /// NOTE: This method assumes there has already been a check to ensure this project is in fact writable in general.
        /// This just checks if a single task or resource is writable on that field.
        /// </summary>
        /// <param name="prj">The project whose field we are checking</param>
        /// <param name="prjField">The field we are checking</param>
        /// <param name="taskField">true = task field, false = resource field.</param>
        /// <returns></returns>
        public static bool IsFieldWritable(this Project prj, PjField prjField, bool taskField = true)
        {
            if (prj == null) { return false; }

            if (taskField)
            {
                // Try to find a task that is not a summary.
                Task t = null;
                // Summary tasks are skipped, presumably because many of their fields are rolled up
                // from subtasks. If the project has only summary or blank tasks, the method
                // returns false.
                foreach (Task t2 in prj.Tasks)
                {
                    if(t2 != null)
                    {
                        if(t2.Summary == false)
                        {
                            t = t2;
                            break;
                        }
                    }
                }

                if( t != null)
                {
                    string s = t.GetField(prjField);
                    // The test writes back the value that is already there, so a successful check
                    // leaves the task's data unchanged.
                    return t.TrySetField2(prjField, s);
                }
            }
            else
            {
                // Only the first resource is probed. The Resources collection is 1-based.
                Resource r = prj.Resources.Count > 0 ? prj.Resources[1] : null;
                if(r != null)
                {
                    string s = r.GetField(prjField);
                    try
                    {
                        r.SetField(prjField, s);
                        return true;
                    }
                    catch(Exception ex)
                    {
                        return false;
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// Get a list of all macro names in the given project.
        /// </summary>
        /// <returns>A list of macro names.</returns>
        public static List<string> Macros(this Project prj)
        {
            List<string> list = new List<string>();

            if (prj != null)
            {
                // Pull in the current project
                VBProject vbp = prj.VBProject;

                int i = 0;
                vbext_ProcKind theKind;

                // Each component will have 1 our more modules.
                foreach (VBComponent vbc in vbp.VBComponents)
                {
                    i = vbc.CodeModule.CountOfDeclarationLines + 1;

                    // We can page through the CountOfLines because each Proc will be a line and then 1 skipped, and we are skipping the
                    // Declaration lines because those can't be a Macro.
                    while (i <= vbc.CodeModule.CountOfLines)
                    {
                        // This function will give us the name of the project (ProcName) and then we can use that name to find the count of the lines
                        // in the project with CodeModule.ProcCountLines
                        string procName = vbc.CodeModule.get_ProcOfLine(i, out theKind);
                        list.Add(procName);
                        // Procedures are listed in module order. Names that repeat across
                        // components appear once per component.
                        i = i + vbc.CodeModule.get_ProcCountLines(procName, theKind);
                    }

                }



            }

            return list;
        }

        /// <summary>
        /// Name of the file without the .mpp extension.
        /// </summary>
        /// <param name="p">This is the project that is being modified by the function.</param>
        /// <returns>string of the Project name without the file extension</returns>
        public static string NameWithoutExtension(this Project p)
        {
            if (p != null)
            {
                return FileHelper.GetFileNameWithoutExtension(p.Name, ".mpp");
            }
            else return string.Empty;
        }

        /// <summary>
        /// Clear all filters, expanded grouping and tables for a project
        /// </summary>
        /// <param name="Prj">This is the project that is being modified by the function.</param>
        /// <param name="ClearGroupView">Does the function clear the group definition of the project.</param>
        public static void ShowAll(this Project Prj, bool ClearGroupView = false)
        {
            if (Prj != null)
            {
                MSPViewUtilities.ShowAll(Prj, ClearGroupView);
            }
        }

        /// <summary>
        /// Get a list of possible project/file properties
        /// </summary>
        /// <returns>List of strings of possible summary property names</returns>
        public static List<string> SummaryPropertyNames(this Project prj)
        {
            List<string> list = new List<string>();

            if (prj != null)
            {
                list.Add("Subject");
                list.Add("Author");
                list.Add("Manager");
                list.Add("Company");
                list.Add("Category");
                list.Add("Keywords");
                list.Add("Comments");
                list.Add("Hyperlink base");
            }

            return list;
        }

        public static List<string> UnlinkedCustomPropertyNames(this Project prj)
        {
            List<string> list = new List<string>();

            if (prj != null)
            {
                // The Name returns type object, so convert it to string.
                dynamic props = prj.CustomDocumentProperties;
                foreach (dynamic j in props)
                {
                    if (j.LinkToContent == false)
                    {
                        list.Add(j.Name);
                    }
                }
            }

            return list;
        }

        internal static bool IsTaskInProject(this Project prj, Task t)
        {
            bool res = false;

            string ExternalTaskProject = MSPTaskExtensions.ProjectWithoutExtension(t);
            string projectName = prj.NameWithoutExtension(); // name of the project without the mpp extention
            string fullProjName = prj.FullNameWithoutExtension();

            // An external task counts only when its source path matches the full project path. A
            // name match alone, which ignores the folder, is enough only for local tasks.
            if (projectName == ExternalTaskProject || fullProjName == ExternalTaskProject)
            {
                if (t.ExternalTask == false)
                {
                    res = true;
                }
                else if (FileHelper.GetFilePathWithoutExtention(t.Project, ".mpp") == fullProjName)
                {
                    res = true;
                }
            }

            return res;
        }

        internal static bool IsResourceInProject(this Project prj, Resource r)
        {
            string projectName = prj.NameWithoutExtension(); // name of the project without the mpp extention
            string ExternalTaskProject = MSPResourceExtensions.ProjectWithoutExtension(r);

            string fullProjName = prj.FullNameWithoutExtension();

            if (projectName == ExternalTaskProject || fullProjName == ExternalTaskProject)
            {
                return true;
            }
            else return false;

        }

        /// <summary>
        /// Delete a field from the file
        /// </summary>
        /// <param name="prj">This is the project whose field we are deleting</param>
        /// <param name="field">The field we are deleting</param>
        /// <returns></returns>
        public static bool DeleteField(this Project prj, IMSPField field)
        {
            bool success = false;
            bool isTaskField;
            string name;
            string filePath = prj.FullName;

            if(field.EntityType == MSPEntityType.Task)
            {
                isTaskField = true;
            }
            else
            {
                isTaskField = false;
            }

            if(field.IsEnterprise == false)
            {
                IMSPLocalField localField = (IMSPLocalField)field;
                // The organizer identifies local fields by "Custom (Field)" when a custom name
                // exists, otherwise by the field name alone.
                if(string.IsNullOrWhiteSpace(localField.CustomName))
                {
                    name = localField.Name;
                }
                else
                {
                    name = localField.CustomName + " (" + localField.Name + ")";
                }
            }
            else
            {
                name = field.Name;
            }


            try
            {
                prj.GetApplication().OrganizerDeleteItem(PjOrganizer.pjFields, filePath, name, isTaskField);
                success = true;
            }
            catch (Exception ex)
            {
                // The second attempt appends the .mpp extension, for projects whose FullName lacks
                // it. Any failure of the retry is reported as false, not thrown.
                if (!filePath.ToLower().EndsWith(".mpp"))
                {
                    filePath = filePath + ".mpp";
                }
               try
                {
                    prj.GetApplication().OrganizerDeleteItem(PjOrganizer.pjFields, filePath, name, isTaskField);
                    success = true;
                }
                catch (Exception ex2)
                {
                    success = false;
                }
            }

            return success;
        }

        #region Project Extensions

        /// <summary>
        /// Get the status date of a project.
        /// First try to get the status date, if that date is blank, then 
        /// check for the current date, and but the current date if it is not blank.
        /// </summary>
        /// <param name="prj">Project to check </param>
        /// <returns>Status date or Current date</returns>
        public static DateTime ProjectStatusDate(this Project prj)
        {
            // An unset status date comes back as a non-date value such as "NA", so testing the
            // text decides whether to fall back to the current date.
            DateTime dt = (CyraVik.Common.TextServices.TextHelper.IsDate(prj.StatusDate.ToString()))
                ? prj.StatusDate
                : prj.CurrentDate;

            return dt;
        }

        #endregion

        #region Task Extensions

        public static bool TaskUniqueIDExists(this Project prj, int uid)
        {
            return MSPTaskUtilities.UniqueIDExists(prj, uid);
        }

        /// <summary>
        /// Get the tasks in a project that has a specific true/false flag.
        /// </summary>
        /// <param name="Flag">Flag1-Flag20 for the file</param>
        /// <returns>List of tasks that have the flag.</returns>
        public static Task[] GetFlaggedTasks(this Project prj, PjField flagField)
        {
            List<Task> list = new List<Task>();

            if (prj != null)
            {
                if (prj.Tasks != null)
                {
                    foreach (Task t in prj.Tasks)
                    {
                        if (t != null)
                        {
                            // Try to get the task's flag field for this input field.
                            // NOTE: this is much more involved than just reading the regular customer Flag fields.
                            // There are 20 flag custom fields that always exist. However a flag can also be set as Indicator value of other fields.
                            //   For example, "PercentageComplete" has an Indicator that has flags (the icons you see).
                            string valNeeded = t.GetField(flagField);

                            bool contains = false;

                            // Flag-type fields report "Yes"/"No" as text, and the comparison
                            // ignores case and culture. Any other text, including an empty string,
                            // counts as not flagged.
                            if (valNeeded.Equals("yes", StringComparison.InvariantCultureIgnoreCase))
                            {
                                contains = true;
                            }

                            if (contains)
                            {
                                list.Add(t);
                            }

                        }
                    }
                }
            }

            return list.ToArray();
        }

        /// <summary>
        /// Get a list of all the tasks that have a duration of 0.
        /// 
        /// This is a milestone.
        /// </summary>
        public static Task[] GetZeroDurationTasks(this Project prj)
        {
            List<Task> list = new List<Task>();

            if (prj != null)
            {
                if (prj.Tasks != null)
                {
                    foreach (Task t in prj.Tasks)
                    {
                        if (t != null)
                        {
                            // Duration is compared in the application's internal units, and only
                            // exactly 0 matches.
                            if (t.Duration == 0)
                            {
                                list.Add(t);
                            }
                        }
                    }
                }
            }

            return list.ToArray();
        }
        #endregion

        #region Status 

        // Set this project as the "active" project in MS Project.
        // It might not be active if the user clicked on a grandchild subproject that 
        // is a direct child of the current active file.
        //
        // Returns true if the active project is the same one requested as Prj.
        // Returns false if the active project could not be set. Is the file open?
        public static bool SetAsActiveProject(this Project prj)
        {
            if (prj == null) { return false; }

            bool result = false;
            Application app = prj.GetApplication();
            // Projects are compared by FullName, a case-sensitive string comparison.
            string activeFile = app.ActiveProject.FullName;
            string clickedFile = prj.FullName;
            if (activeFile != clickedFile)
            {
                // Try to activate the active project...
                try
                {
                    // Each activation attempt is tried only while the previous one failed, and its
                    // exceptions are ignored. The result comes solely from the final FullName
                    // check.
                    app.FileOpenEx(prj.FullName);
                }
                catch (Exception ex)
                {

                }

                // Check for success...

                if (app.ActiveProject.FullName != clickedFile)
                {
                    try
                    {
                        app.WindowUnhide(prj.FullName);
                    }
                    catch (Exception ex)
                    {

                    }
                }

                if (app.ActiveProject.FullName != clickedFile)
                {
                    try
                    {
                        app.WindowActivate(prj.FullName);
                    }
                    catch (Exception ex)
                    {

                    }
                }

                if (app.ActiveProject.FullName == clickedFile)
                {
                    result = true;
                }
            }
            else
            {
                result = true;
            }
            return result;
        }

        // Determines if the project (prj) was opened via the PWA.
        public static bool IsFromPWA(this Project prj)
        {
            if(prj == null) { return false; }
            // Projects opened from the server have a FullName that begins with this prefix instead
            // of a file path.
            if(prj.FullName.StartsWith("<>\\"))
            {
                return true;
            }
            return false;
        }
        /// <summary>
        /// Close the file.
        /// This method checks if it was opened in .pwa and closes the check-out state.
        /// </summary>
        /// <param name="prj"></param>
        /// <param name="saveType"></param>
        /// <param name="pk"></param>
        /// <returns></returns>
        public static bool Close(this Project prj, PjSaveType saveType = PjSaveType.pjDoNotSave, IProgressKeeper pk = null)
        {
            if (prj == null) { return false; }

            bool res = false;

            // First make the project active.
            // This has to be done because FileCloseEx will close the 
            // current project, regardless of which one we are 
            // saying we want to close.
            bool ret = SetAsActiveProject(prj);
            if (ret)
            {
                // If we are attempting to close a project from PWA, and it is to be saved, we have to save and check it in.
                // Doing a just save will not release the checked-out state in my experiments.
                Application app = prj.GetApplication();

                if (saveType == PjSaveType.pjSave && prj.IsFromPWA())
                {
                    if(pk != null) { pk.Message = "Saving " + prj.Name + ". This may take a few moments...";  }
                    // A server project is saved explicitly and then closed without saving. The
                    // final true argument asks for check-in, which releases the check-out.
                    app.FileSave();

                    // First close without doing a save
                    res = app.FileCloseEx(PjSaveType.pjDoNotSave, Type.Missing, true);
                }
                else
                {
                    if(saveType == PjSaveType.pjSave && pk != null) { pk.Message = "Saving " + prj.Name + ". This may take a few moments..."; }
                    res = app.FileCloseEx(saveType);
                }
            }


            return res;
        }



        public static bool HasStatusDate(this Project prj)
        {
            // An unset date turns into non-date text that fails to parse, so false means the date
            // is unset. Parsing uses the current culture.
            return HasDate(prj.StatusDate.ToString());
        }

        public static bool HasActualStart(this Project prj)
        {
            return HasDate(prj.ActualStart.ToString());
        }

        public static bool HasActualFinish(this Project prj)
        {
            return HasDate(prj.ActualFinish.ToString());
        }

        public static bool HasBaselineStart(this Project prj)
        {
            return HasDate(prj.BaselineStart.ToString());
        }

        public static bool HasBaselineFinish(this Project prj)
        {
            return HasDate(prj.BaselineFinish.ToString());
        }

        public static bool HasCurrentDate(this Project prj)
        {
            return HasDate(prj.CurrentDate.ToString());
        }

        private static bool HasDate(string dt)
        {
            if (DateTime.TryParse(dt, out DateTime parsed))
            {
                return true;
            }
            return false;
        }
        #endregion

        public static bool SummaryTasksAreVisible(this Project prj)
        {
            // Check to see if this project has summary tasks
            if (prj == null) { return false; }

            Microsoft.Office.Interop.MSProject.Tasks tasks = prj.TasksInCurrentFilter();
            // The null-conditional operator covers a filter that returns no Tasks collection. An
            // empty array also counts as no summary tasks.
            var arr = tasks?.ToArray();
            if (arr == null) { return false; }
            if (arr.Length == 0) { return false; }
            if (arr.Any(x => x.Summary)) { return true; }

            return false;
        }

        public static void BaselineSaveAll(this Project prj, PjSaveBaselineFrom copyFrom, PjSaveBaselineTo copyInto, bool rollupToSummaryTasks = false, bool rollupFromSubtasks = false)
        {
            Application app = prj.GetApplication();

            // BaselineSave acts on the active project, so the target is opened or activated first.
            if (app.ActiveProject.FullName != prj.FullName)
            {
                app.FileOpenEx(prj.FullName);
            }

            // First baseline the main project.
            //             Enum PjSaveBaselineFrom
            //      pjBaseline	0	Copies or clears the baseline.
            //      pjBaseline1	1
            //      pjBaseline10	10
            //      pjBaseline2	2
            //      pjBaseline3	3
            //      pjBaseline4	4
            //      pjBaseline5	5
            //      pjBaseline6	6
            //      pjBaseline7	7
            //      pjBaseline8	8
            //      pjBaseline9	9

            // Then save a single baseline into a single baseline.
            //           Enum PjSaveBaselineTo
            //  pjBaseline	0	Copies or clears the baseline.
            //  pjBaseline1	1
            //  pjBaseline10	10
            //  pjBaseline2	2
            //  pjBaseline3	3
            //  pjBaseline4	4
            //  pjBaseline5	5
            //  pjBaseline6	6
            //  pjBaseline7	7
            //  pjBaseline8	8
            //  pjBaseline9	9

            app.BaselineSave(true, copyFrom, copyInto, rollupToSummaryTasks, rollupFromSubtasks, Type.Missing);

            // Loop through all subprojects and baseline them.
            if (app.ActiveProject.Subprojects.Count > 0)
            {
                // Each inserted subproject is baselined through its own source project's
                // application, using the same from and to slots. The rollup options are not passed
                // on to subprojects.
                foreach (Subproject sp in app.ActiveProject.Subprojects)
                {
                    Application spApp = sp.SourceProject.GetApplication();
                    if (sp.SourceProject.SetAsActiveProject())
                    {
                        spApp.BaselineSave(true, copyFrom, copyInto);
                    }
                }

                prj.SetAsActiveProject();
            }
        }

        public static string GetCurrencyString(this Project prj, double currencyVal)
        {
            return MSPProjectUtilities.GetCurrencyString(prj, currencyVal);
        }


        #region VIEWS
        public static ViewSingle GetActiveView(this Project prj)
        {
            if (prj == null) { return null; }
            string viewName = prj.CurrentView;
            if (string.IsNullOrWhiteSpace(viewName)) { return null; }

            try
            {
                // An unknown view name makes the indexer throw, and the catch turns that into
                // null.
                return prj.ViewsSingle[viewName];
            }
            catch (Exception ex)
            {
                return null;
            }
        }

        public static bool IsActiveViewANormalTaskView(this Project prj) => MSPViewUtilities.IsActiveViewANormalTaskView(prj);

        public static void ApplyFirstNormalTaskView(this Project prj) => MSPViewUtilities.ApplyFirstNormalTaskView(prj);

        public static void ApplyFirstResourceSheetView(this Project prj) => MSPViewUtilities.ApplyFirstResourceSheetView(prj);

        #endregion
    }
}
