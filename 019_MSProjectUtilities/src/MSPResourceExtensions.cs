using System;
using System.Collections.Generic;
using System.Linq;
using CyraVik.Common.FileServices;
using MSPApp = Microsoft.Office.Interop.MSProject.Application;
using MSPProject = Microsoft.Office.Interop.MSProject.Project;
using MSPRes = Microsoft.Office.Interop.MSProject.Resource;
using MSPResources = Microsoft.Office.Interop.MSProject.Resources;
using MSPSubpr = Microsoft.Office.Interop.MSProject.Subproject;
using PJFLD = Microsoft.Office.Interop.MSProject.PjField;

namespace MSProjectUtilities
{
    public static class MSPResourceExtensions
    {
        /// <summary>
        /// returns the parent Application object for a <see cref="MSPRes"/> object.
        /// </summary>
        /// <param name="pjThing">the <see cref="MSPRes"/> object</param>
        /// <returns>the parent Application object for a <see cref="MSPRes"/> object.</returns>
        public static Microsoft.Office.Interop.MSProject.Application GetApplication(this MSPRes pjThing)
        {
            Microsoft.Office.Interop.MSProject.Application pjApp;

            try
            {
                // Reading Application on a resource that is gone or detached can throw; that case
                // is treated like a null result.
                pjApp = pjThing.Application;
            }
            catch (Exception)
            {
                pjApp = null;
            }

            if (pjApp == null)
            {
                // Falls back to the running application found by the helper when the resource
                // cannot supply one.
                pjApp = MSPApplicationUtilities.GetMSPProjectApplication();
            }

            return pjApp;
        }

        /// <summary>
        /// Returns the name of a <see cref="MSPRes"/> object's parent custom ".mpp" file object without its extension.
        /// </summary>
        /// <param name="r">the <see cref="MSPRes"/> object</param>
        /// <returns>the name of a <see cref="MSPRes"/> object's parent custom ".mpp" file object without its extension.</returns>
        public static string ProjectWithoutExtension(this MSPRes r)
        {
            if (r != null)
            {
                return FileHelper.GetFileNameWithoutExtension(r.Project, ".mpp");
            }

            // A null resource yields an empty string rather than throwing.
            return string.Empty;
        }

        /// <summary>
        /// Can return null if resource not found.
        /// </summary>
        public static MSPProject ProjectObject(this MSPRes r)
        {
            if (r != null)
            {
                // Top-level projects are checked first; subprojects are searched only when their
                // master project does not contain the resource.
                foreach (MSPProject p in r.GetApplication().Projects)
                {
                    if (p.IsResourceInProject(r))
                    {
                        return p;
                    }
                    else
                    {
                        if (p.Subprojects.Count > 0)
                        {
                            foreach (MSPSubpr sp in p.Subprojects)
                            {
                                if (sp.SourceProject.IsResourceInProject(r))
                                {
                                    // The source project of the subproject is returned, not the
                                    // master project that holds it.
                                    return sp.SourceProject;
                                }
                            }
                        }
                    }
                }
            }
            return null;
        }


        /// <summary>
        /// Returns true only if the given field can be both read and written to without error.
        /// </summary>
        /// <param name="r">the <see cref="MSPRes"/> object</param>
        /// <param name="prjField">the <see cref="PJFLD"/> enum to check.</param>
        /// <returns>bool</returns>
        public static bool IsFieldWritable(this MSPRes r, PJFLD prjField)
        {
            bool b;
            if (r != null)
            {
                // GetField runs outside the try, so a field that cannot be read throws to the
                // caller instead of returning false.
                var o = r.GetField(prjField);
                try
                {
                    // The value just read is written back unchanged, so a successful probe leaves
                    // the field as it was.
                    r.SetField(prjField, o);
                    b = true;
                }
                catch (Exception)
                {
                    b = false;
                }
            }
            else
            {
                return false;
            }
            return b;
        }

        public static MSPRes[] ToArray(this MSPResources resources)
        {
            var result = new MSPRes[] { };
            if (resources != null)
            {
                result = new MSPRes[resources.Count];
                for (var i = 0; i < resources.Count; i++)
                {
                    // Office interop collections are 1-based, so array slot i holds item i + 1.
                    result[i] = resources[i + 1];
                }
                // Empty slots are dropped, so the returned array can be shorter than Count.
                result = result.Where(r => r != null).ToArray();
            }

            return result;
        }

        public static bool ValuesInFieldAreUnique(this MSPResources reses, PJFLD fieldConstant, bool includeBlanks = false)
        {
            var values = new HashSet<string>();
            // Null resources are skipped, so gaps in the collection never count as values.
            foreach (MSPRes r in reses)
            {
                if (r != null)
                {
                    var val = string.Empty;
                    try
                    {
                        val = r.GetField(fieldConstant);
                    }
                    catch (Exception)
                    {
                        // A field that cannot be read makes the whole check fail rather than being
                        // skipped.
                        return false;
                    }

                    var doCheck = true;
                    if (!includeBlanks)
                    {
                        // With includeBlanks false, empty or whitespace values are ignored, so
                        // many blank resources still count as unique.
                        if (string.IsNullOrWhiteSpace(val))
                        {
                            doCheck = false;
                        }
                    }
                    if (doCheck)
                    {
                        // Comparison is ordinal and case-sensitive, so "A" and "a" are different
                        // values.
                        if (values.Contains(val))
                        {
                            return false;
                        }
                        values.Add(val);
                    }
                }
            }

            return true;

        }
    }
}
