/*
 * Moves lookup settings saved by an older VBA tool, under the current user's VB and VBA Program
 * Settings key, into the add-in's own registry layout. Each old value name is a project name
 * followed by a field name. The name is split into those two parts, the settings are grouped by
 * project, and each project gets one subkey holding one value per known field. ConvertOldVersion
 * creates the parent paths first, and the value writes only fill in values that are not there yet.
 */
using Microsoft.Win32;
using System.Collections.Generic;
using System.Linq;
using System;

namespace JalviLio.Utilities
{
    public static class OldVersionConverter
    {
        public static void ConvertOldVersion()
        {
            // Path relative to HKEY_CURRENT_USER; it must exist before the lookup subtree is added
            // beneath it.
            RegistryUtilities.CreateRegistryPath(@"Software\BRASATEC Tools\BRASATEC Tools for Microsoft Excel\Default Settings");
            SetupProjectLookupSettings();
        }

        private static void SetupProjectLookupSettings()
        {
            List<OldLookupSetting> Settings = GetOldLookupSettingsList();
            string RegistryKeyPath = @"Software\BRASATEC Tools\BRASATEC Tools for Microsoft Excel\Default Settings\Project Lookup Tools Settings";
            RegistryUtilities.CreateRegistryPath(RegistryKeyPath);
            
            // With no old settings, nothing beyond the empty lookup key is created.
            if(Settings.Any())
            {
                //Create the different keys for each project
                foreach (string Prj in Settings.Select(s => s.ProjectName).Distinct())
                {
                    // Each project subkey gets a value for each of the 55 known fields.
                    string[] FieldsList = GetMSProjectFieldNamesUsedByOldLookupTools();
                    RegistryUtilities.CreateRegistryPath(RegistryKeyPath + @"\" + Prj);
                    
                    //Now create registry keys for all the fields
                    for (int FieldNum = 0; FieldNum < FieldsList.Length; FieldNum++)
                    {
                        // Settings for one project and one field; the first match's text becomes
                        // the value, and CreateRegistryKey leaves an existing value in place.
                        var Result = Settings.Where(s => s.MSProjectField == FieldsList[FieldNum] && s.ProjectName == Prj).Select(s => s.TitlePossibilities);
                        
                        //UPDATE PROJECT LOOKKUP TOOL KEY                        
                        RegistryUtilities.CreateRegistryKey(@"HKEY_CURRENT_USER\" + RegistryKeyPath + @"\" + Prj, FieldsList[FieldNum], Result.First());
                    }
                }
            }
        }

        /// <summary>
        /// Returns an empty list when the old key is absent: OpenSubKey then yields null, the
        /// GetValueNames call throws, and the catch leaves RegKeys null.
        /// </summary>
        private static List<OldLookupSetting> GetOldLookupSettingsList()
        {
            List<OldLookupSetting> Settings = new List<OldLookupSetting>();
            string[] RegKeys;
            
            //GET REGISTRY KEYS
            try
            {
                RegKeys = Registry.CurrentUser.OpenSubKey(@"Software\VB and VBA Program Settings\BRASATECProjectLookupTools\Settings").GetValueNames();
            }
            catch (System.Exception)
            {
                RegKeys = null;
            }

            if (RegKeys != null)
            {
                for (int i = 0; i < RegKeys.Length; i++)
                {
                    string ProjField = GetProjectField(RegKeys[i]);

                    // ProjField is passed as the default, which Registry.GetValue returns only
                    // when the named value is missing at read time.
                    string LocationPossibilities = Registry.GetValue(@"HKEY_CURRENT_USER\Software\VB and VBA Program Settings\BRASATECProjectLookupTools\Settings", RegKeys[i], ProjField).ToString();

                    Settings.Add(new OldLookupSetting(GetProjectName(RegKeys[i]), ProjField, LocationPossibilities));
                }
            }

            return Settings;
        }

        /// <summary>
        /// Finds the first known field name that ends the value name and cuts it off. Because "ID"
        /// also ends "Unique ID", a name containing "Unique ID" is matched only by the "Unique ID"
        /// entry: "PlanUnique ID" skips "ID" at index 1 and yields "Plan" at index 2. No match
        /// gives an empty string.
        /// </summary>
        private static string GetProjectName(string RegValue)
        {
            string[] FieldNamesUsedByOldLookupTools = GetMSProjectFieldNamesUsedByOldLookupTools();
            string ProjectName = string.Empty;

            for (int i = 0; i < FieldNamesUsedByOldLookupTools.Length; i++)
            {
                if (RegValue.Right(FieldNamesUsedByOldLookupTools[i].Length) == FieldNamesUsedByOldLookupTools[i])
                {
                    if (!RegValue.Contains("Unique ID"))
                    {
                        ProjectName = RegValue.Substring(0, RegValue.Length - FieldNamesUsedByOldLookupTools[i].Length);
                        break;
                    }
                    else
                    {
                        if (FieldNamesUsedByOldLookupTools[i] == "Unique ID")
                        {
                            ProjectName = RegValue.Substring(0, RegValue.Length - FieldNamesUsedByOldLookupTools[i].Length);
                            break;
                        }
                    }
                }
            }

            return ProjectName;
        }

        /// <summary>
        /// Uses the same matching as GetProjectName, so both methods split a value name at the same
        /// field; this one returns the field itself, for example "PlanText3" gives "Text3".
        /// </summary>
        private static string GetProjectField(string RegValue)
        {
            string[] FieldNamesUsedByOldLookupTools = GetMSProjectFieldNamesUsedByOldLookupTools();
            string Field = string.Empty;

            for (int i = 0; i < FieldNamesUsedByOldLookupTools.Length; i++)
            {
                if (RegValue.Right(FieldNamesUsedByOldLookupTools[i].Length) == FieldNamesUsedByOldLookupTools[i])
                {
                    if (!RegValue.Contains("Unique ID"))
                    {
                        Field = FieldNamesUsedByOldLookupTools[i];
                        break;
                    }
                    else
                    {
                        if (FieldNamesUsedByOldLookupTools[i] == "Unique ID")
                        {
                            Field = FieldNamesUsedByOldLookupTools[i];
                            break;
                        }
                    }
                }
            }

            return Field;
        }

        /// <summary>
        /// The order matters to the suffix search: base fields at 0 to 4, Text1 to Text30 at 5 to
        /// 34 and Number1 to Number20 at 35 to 54, filling all 55 slots.
        /// </summary>
        private static string[] GetMSProjectFieldNamesUsedByOldLookupTools()
        {
            string[] Fields = new string[55];
            Fields[0] = "Name";
            Fields[1] = "ID";
            Fields[2] = "Unique ID";
            Fields[3] = "Contact";
            Fields[4] = "WBS";

            for (int i = 1; i <= 30; i++)
            {
                Fields[i + 4] = "Text" + i.ToString();
            }

            for (int i = 1; i <= 20; i++)
            {
                Fields[i + 34] = "Number" + i.ToString();
            }            

            return Fields;
        }
    }

    /// <summary>
    /// One old value after splitting: its project, its field and the stored text.
    /// </summary>
    public class OldLookupSetting
    {
        public string ProjectName { get; set; }
        public string MSProjectField { get; set; }
        public string TitlePossibilities { get; set; }

        public OldLookupSetting(string PrjName, string MSPField, string Possibilities)
        {
            ProjectName = PrjName;
            MSProjectField = MSPField;
            TitlePossibilities = Possibilities;
        }
    }
}
