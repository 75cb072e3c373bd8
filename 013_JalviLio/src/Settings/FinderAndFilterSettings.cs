/*
 * Stores, under the current user's registry, the header names that may identify each field of a
 * project, with one subkey per project under a shared lookup path. A settings object creates its
 * project subkey when constructed. It reads a field's comma-joined list, falling back to built-in
 * defaults, and writes lists back in the same comma-joined form. The defaults class builds one
 * settings object per saved project subkey when constructed. It then hands out the object matching
 * a project name, or creates and caches a new one.
 */
using Microsoft.Win32;
using JalviLio.Utilities;
using System;
using System.Collections.Generic;
using System.Linq;

namespace JalviLio.Settings
{
    public class FinderAndFilterSettings
    {
        public static List<string> SavedProjectNames
        {
            // Each subkey name under the lookup path is a project with saved settings; the
            // defaults class constructor turns each one into a settings object.
            get { return Registry.CurrentUser.OpenSubKey(RegistryUtilities.RegistryPaths.ProjectLookupTools).GetSubKeyNames().ToList(); }
        }

        /// <summary>
        /// Matching on FieldName is exact and case-sensitive. Known fields get fixed header
        /// variants, and any other field gets its own name. When a custom name is given, it also
        /// gets that name and four combinations: field "Text1" with custom "Owner" yields Text1,
        /// Owner, "Owner (Text1)", "Owner(Text1)", "Text1 (Owner)" and "Text1(Owner)".
        /// </summary>
        public static string[] GetDefaultPossibilities(string FieldName, string FieldCustomName = "")
        {
            switch (FieldName)
            {
                case "Name":
                    return new string[] { "Name", "Task Name", "TaskName", "Tsk Name", "TskName", "Shape Name", "SRA Task Name", "Task Description" };
                case "ID":
                    return new string[] { "ID", "Task ID", "TaskID", "Tsk ID", "TskID" };
                case "Unique ID":
                    return new string[] { "Unique ID", "UniqueID", "Task Unique ID", "Task UniqueID", "TaskUnique ID", "TaskUniqueID", "Tsk Unique ID", "Tsk UniqueID", "TskUnique ID", "TskUniqueID", "UID", "Task UID", "TaskUID", "Tsk UID", "TskUID", "Id(UniqueID)", "SRA Task UID" };
                case "Contact":
                    return new string[] { "Contact" };
                case "WBS":
                    return new string[] { "WBS", "Work Breakdown Structure" };
                default:
                    // A whitespace-only custom name counts as absent, so only the field name is
                    // returned.
                    if (!String.IsNullOrWhiteSpace(FieldCustomName))
                    {
                        return new string[] { FieldName, FieldCustomName, FieldCustomName + " (" + FieldName + ")", FieldCustomName + "(" + FieldName + ")", FieldName + " (" + FieldCustomName + ")", FieldName + "(" + FieldCustomName + ")" };
                    }
                    return new string[] { FieldName };
            }
        }

        public string ProjectName { get; }

        public FinderAndFilterSettings(string PrjName)
        {
            ProjectName = PrjName;
            // Every instance works under its own subkey named after the project, and that subkey
            // is created here, before any read or write.
            _regPath = RegistryUtilities.RegistryPaths.ProjectLookupTools + "\\" + ProjectName;
            RegistryUtilities.CreateRegistryPath(_regPath);
        }


        private string _regPath;
        public List<string> GetSavedFieldPossibilities(string Field, string CustomFieldName = "")
        {
            // Defaults are comma-joined so the fallback has the same form as a stored value; a
            // header that itself contains a comma comes back split into two entries.
            string defs = string.Join(",", GetDefaultPossibilities(Field, CustomFieldName));
            // The ?? also falls back to the joined defaults when the registry helper returns null.
            string regStrings = RegistryUtilities.GetRegistryKeyValue(_regPath, Field, defs) ?? defs;
            // An empty stored string yields one empty entry, because Split always returns at least
            // one element.
            return regStrings.Split(',').ToList();
        }

        /// <summary>
        /// The overloads all store under the field name as value name. List and array inputs are
        /// comma-joined, while the string overload stores its argument as given, which is read back
        /// split on its commas.
        /// </summary>
        public void SaveFieldPossibilities(string FieldName, List<string> Possibilities)
        {
            string list = string.Join(",", Possibilities.ToArray());
            RegistryUtilities.SaveRegistryKeyValue(_regPath, FieldName, list);
        }

        public void SaveFieldPossibilities(string FieldName, string Possibilities)
        {
            RegistryUtilities.SaveRegistryKeyValue(_regPath, FieldName, Possibilities);
        }

        public void SaveFieldPossibilities(string FieldName, string[] Possibilities)
        {
            string list = string.Join(",", Possibilities);
            RegistryUtilities.SaveRegistryKeyValue(_regPath, FieldName, list);
        }
    }

    public class CyraVikForMSEDefaultSettings
    {
        private List<FinderAndFilterSettings> _finderAndFilterDefaults;
        public FinderAndFilterSettings FinderAndFilterDefaults(string ProjectName)
        {
            // For an unknown project a new entry is added to the list and returned.
            FinderAndFilterSettings setting = null;
            if (_finderAndFilterDefaults.Any())
            {
                // Lookup is by exact, case-sensitive project name, and the first match is
                // returned.
                var set = _finderAndFilterDefaults.FirstOrDefault(x => x.ProjectName == ProjectName);
                if (set != null)
                {
                    setting = set;
                }
                else
                {
                    //add setting to list, so it will be found next time
                    AddFindilterSettingsToList(ProjectName);
                    // Last() is the entry just appended by AddFindilterSettingsToList.
                    setting = _finderAndFilterDefaults.Last();
                }

            }
            else
            {
                //add setting to list
                AddFindilterSettingsToList(ProjectName);
                setting = _finderAndFilterDefaults.Last();
            }
            return setting;
        }

        /// <summary>
        /// Loading every saved project subkey up front lets FinderAndFilterDefaults find projects
        /// from earlier sessions instead of creating new entries for them.
        /// </summary>
        public CyraVikForMSEDefaultSettings()
        {
            var FinderSettings = FinderAndFilterSettings.SavedProjectNames;

            _finderAndFilterDefaults = new List<FinderAndFilterSettings>();

            if (FinderSettings.Any())
            {
                for (int i = 0; i < FinderSettings.Count; i++)
                {
                    _finderAndFilterDefaults.Add(new FinderAndFilterSettings(FinderSettings[i]));
                }
            }
        }

        /// <summary>
        /// Constructing the settings creates the project's registry subkey, so the project appears
        /// in SavedProjectNames from then on.
        /// </summary>
        private void AddFindilterSettingsToList(string prjName)
        {
            FinderAndFilterSettings setting = new FinderAndFilterSettings(prjName);
            _finderAndFilterDefaults.Add(setting);
        }
    }
}
