using Microsoft.Office.Interop.MSProject;
using CyraVik.Common.TextServices;
using System;
using System.Collections.Generic;


namespace MSProjectUtilities
{

    /// <summary>
    /// This helper class is used to clear 'custom' fields (i.e. Text & Flag fields) that MS Project does not use as default data fields at runtime of the asset tool plugin. 
    /// </summary>
    public partial class MSPFieldHelper : IMSPFieldHelper, IDisposable
    {

        public static bool ParseFlagFieldValue(string val)
        {
            // Anything other than true/yes/false/no goes to Boolean.Parse, which throws; a null
            // value throws before that.
            if (val.Equals("true", StringComparison.InvariantCultureIgnoreCase) || val.Equals("yes", StringComparison.InvariantCultureIgnoreCase))
                return true;
            else if (val.Equals("false", StringComparison.InvariantCultureIgnoreCase) || val.Equals("no", StringComparison.InvariantCultureIgnoreCase))
                return false;
            else
                return Boolean.Parse(val);
        }

        public static string ConvertBoolToFlagFieldValue(bool val)
        {
            if (val)
                return "Yes";
            else
                return "No";
        }

        public static double ParseNumberFieldValueDouble(string val)
        {
            // Blank or whitespace-only text reads as 0; other text uses the current culture and
            // may throw.
            if (String.IsNullOrWhiteSpace(val))
                return 0.0;
            else
                return Double.Parse(val);
        }

        public static short ParseNumberFieldValueShort(string val)
        {
            // Values outside -32768..32767 make Int16.Parse throw an overflow.
            if (String.IsNullOrWhiteSpace(val))
                return 0;
            else
                return Int16.Parse(val);
        }

        public static T1 ParseFieldEnumValue<T1, T2>(string val)
            where T1 : struct, IConvertible
            where T2 : struct, IConvertible
        {

            // Each value of T2 is matched by its description, its name or its integer text,
            // ignoring case; the first match wins, and T2 values must cast directly to T1.
            foreach (object v in Enum.GetValues(typeof(T2)))
            {
                T1 valEnum = (T1)v;
                string desc = ((Enum)v).DescriptionAttr();
                string name = valEnum.ToString();
                string constTypeIdVal = ((int)(object)valEnum).ToString();
                if (val.Equals(desc, StringComparison.InvariantCultureIgnoreCase) || val.Equals(name, StringComparison.InvariantCultureIgnoreCase) || val.Equals(constTypeIdVal, StringComparison.InvariantCultureIgnoreCase))
                    return valEnum;
            }
            // Reached when nothing matches, including an empty string.
            throw new ArgumentException("The value supplied is not a valid MS Project Constraint Type", val);

        }

        /// <summary>
        /// This method clears the values for any SharePoint fields that can be edited in MS Project by the user (i.e. text, flag and date fields)
        /// </summary>
        public static void ClearTaskFields(Project prj, Dictionary<int, MSPFieldDataType> fieldWithDataTypeDictionary)
        {
            if (prj == null)
                return;

            //see https://support.microsoft.com/en-us/kb/214449 for steps to make sure custom fields are refreshed before clearing
            Microsoft.Office.Interop.MSProject.Application theApp = prj.GetApplication();
            // Showing every task and switching to a sheet view comes before any clearing, so that
            // SetTaskFieldByID reaches all tasks and custom fields are refreshed first.
            prj.ShowAll(false);
            theApp.SelectSheet();
            // for each custom field, loop over each task, assigning the new value. 
            foreach (int val in fieldWithDataTypeDictionary.Keys)
            {
                PjField field = (PjField)val;
                MSPFieldDataType fieldDataType = fieldWithDataTypeDictionary[val];
                if (prj.IsFieldWritable(field, true))
                {
                    string valStr = string.Empty;
                    // for some reason (only discovered through testing), the when the flag for 'SkipError' is set to TRUE, the Notes field does not clear properly . Unless you first select the entire column in MS Project, and the use the 'clear contents' command. It was discovered that using the 'SkipError' flag was required to handle a read-only Task ID 0 in the collection of tasks to clear. This fix will work around the quirk that was discovered. 
                    PjField fieldUse = field;
                    // Notes is written through the sheet-notes field instead, because clearing
                    // pjTaskNotes with SkipError set leaves the notes in place; Flag-typed entries
                    // keep the field as given.
                    if (fieldDataType != MSPFieldDataType.Flag && field == PjField.pjTaskNotes)
                        fieldUse = PjField.pjTaskSheetNotes;
                    // The third argument (SkipError) is true so the read-only task with ID 0 does
                    // not stop the clear; the empty string is written to every task shown in the
                    // sheet.
                    theApp.SetTaskFieldByID(fieldUse, valStr, true, false);
                }
            }
        }


        public static void ClearTaskFields2(Project prj, Task[] tsks, PjField[] fields)
        {
            if (prj == null)
                return;

            //Get default values of fields to clear.
            Dictionary<PjField, string> fieldWithDefaultValueDictionary = new Dictionary<PjField, string>();
            foreach (PjField val in fields)
            {
                // Field value 0 and non-writable fields are skipped; a field listed twice makes
                // Add throw.
                if (prj.IsFieldWritable(val, true) && (int)val != 0)
                {
                    // Each default is looked up once per field, not once per task, then reused for
                    // every task below.
                    fieldWithDefaultValueDictionary.Add(val, MSPFieldHelper.DefaultValue(val, prj));
                }
            }

            foreach (Task t in tsks)
            {
                // Null entries in the task array are skipped, as the Tasks collection can hold
                // blanks.
                if (t != null)
                {
                    foreach (PjField val in fieldWithDefaultValueDictionary.Keys)
                    {
                        t.SetField2(val, fieldWithDefaultValueDictionary[val]);
                    }

                }

            }
        }

    }
}
