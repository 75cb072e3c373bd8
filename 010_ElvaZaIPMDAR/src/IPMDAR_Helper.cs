/*
 * Reads Microsoft Project task and resource fields as text. The helpers filter nullable field
 * constants down to those present in the active project, read one field, join several fields with
 * a delimiter, and decide whether a task is flagged as on a path. GetValidFields builds on
 * FieldExists, and TaskIsOnPath builds on GetFieldData; no state is kept between calls.
 */
using Microsoft.Office.Interop.MSProject;
using Exception = System.Exception;
using MSProjectUtilities;
using System;
using System.Collections.Generic;
using System.Linq;

namespace ElvaZa.IPMDAR
{
    internal class IPMDAR_Helper
    {
        /// <summary>
        /// A null constant counts as missing without asking the project.
        /// </summary>
        internal static bool FieldExists(Microsoft.Office.Interop.MSProject.Application prjApp, PjField? fieldConst)
        {
            return (fieldConst != null && MSPFieldHelper.DoesFieldExistInActiveProject(prjApp, fieldConst.Value));
        }

        /// <summary>
        /// Null or empty input gives an empty array; kept fields stay in input order, and
        /// duplicates are not removed.
        /// </summary>
        internal static PjField[] GetValidFields(Microsoft.Office.Interop.MSProject.Application prjApp, PjField?[] fieldConsts)
        {
            List<PjField> goodFields = new List<PjField>();

            if (fieldConsts != null && fieldConsts.Any())
            {
                foreach (PjField? f in fieldConsts)
                {
                    if (FieldExists(prjApp, f))
                    {
                        goodFields.Add(f.Value);
                    }
                }
            }

            return goodFields.ToArray();
        }

        /// <summary>
        /// Returns null when the field is null, when x is neither a Task nor a Resource, or when
        /// the read throws, since any exception is swallowed here.
        /// </summary>
        internal static string GetFieldData<T>(T x, PjField? f)
        {
            string fieldData = null;

            if (f != null)
            {
                try
                {
                    if (x is Task) { fieldData = (x as Task).GetField(f.Value); }
                    if (x is Resource) { fieldData = (x as Resource).GetField(f.Value); }
                }
                catch (Exception) { }
            }

            return fieldData?.Trim();
        }

        internal static string GetConcatenatedFieldData(Task t, PjField?[] fields, char delimiter)
        {
            string rval = string.Empty;

            if (fields != null && fields.Any())
            {
                // A single field is returned as it is, with no delimiter added.
                if (fields.Length > 1)
                {
                    foreach (PjField f in fields)
                    {
                        rval += t.GetField(f) + delimiter.ToString();
                    }

                    // For example, values "x" and "y" with ',' first build "x,y,", and removing
                    // the last character leaves "x,y".
                    rval = rval.Remove(rval.Length - 1); //trailing delimiter
                }
                else
                {
                    rval = t.GetField(fields.FirstOrDefault().Value);
                }
            }

            return rval;
        }

        /// <summary>
        /// The text is matched ignoring case against Yes, True, Primary, 1, 2 and 3; a null field,
        /// a failed read or blank text gives false.
        /// </summary>
        internal static bool TaskIsOnPath(Task t, PjField? pathField)
        {
            string taskOnPath = GetFieldData(t, pathField);

            if (!string.IsNullOrWhiteSpace(taskOnPath))
            {
                taskOnPath = taskOnPath.Trim();
                if (taskOnPath.Equals("Yes", StringComparison.InvariantCultureIgnoreCase) ||
                    taskOnPath.Equals("True", StringComparison.InvariantCultureIgnoreCase) ||
                    taskOnPath.Equals("Primary", StringComparison.InvariantCultureIgnoreCase) ||
                    taskOnPath.Equals("1", StringComparison.InvariantCultureIgnoreCase) ||
                    taskOnPath.Equals("2", StringComparison.InvariantCultureIgnoreCase) ||
                    taskOnPath.Equals("3", StringComparison.InvariantCultureIgnoreCase)
                    )
                {
                    return true;
                }
                else { return false; }
            }
            else
            {
                return false;
            }
        }
    }
}
