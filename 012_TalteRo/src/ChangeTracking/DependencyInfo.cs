/*
 * Turns a comma-separated Microsoft Project dependency string into an array of DependencyInfo
 * records, each holding a predecessor's unique ID, its link type and its lag text.
 * FromDependenciesString strips the project's own name from the text, then splits it on commas and
 * hands each piece to FromDependencyString. MSPDependencyUtilities does the actual reading of ID,
 * type and lag.
 */
using System;
using System.Collections.Generic;
using System.IO;

using MSProjectUtilities;
using Microsoft.Office.Interop.MSProject;

namespace TalteRo.ChangeTracking
{
    // parsed information about a single task dependency
    internal class DependencyInfo
    {
        internal int UID { get; set; }
        internal PjTaskLinkType Type { get; set; }
        internal string LagString { get; set; }

        internal static DependencyInfo[] FromDependenciesString(string dependenciesString, bool dependencyIDsAreUnique, Microsoft.Office.Interop.MSProject.Project prj)
        {
            var info = new List<DependencyInfo>();

            if (!string.IsNullOrWhiteSpace(dependenciesString))
            {
                // Removes the project's name followed by either directory separator character, so
                // an entry prefixed with this project's name is read like an unprefixed one.
                dependenciesString = dependenciesString
                .Replace($"{prj.NameWithoutExtension()}{Path.DirectorySeparatorChar}", "");

                dependenciesString = dependenciesString
                .Replace($"{prj.NameWithoutExtension()}{Path.AltDirectorySeparatorChar}", "");

                var split = dependenciesString.Split(new char[] { ',' });
                foreach (var str in split)
                {
                    // A whitespace-only piece, as between two adjacent commas, comes back null and
                    // is still added, so the returned array can hold null entries.
                    var dependency = DependencyInfo.FromDependencyString(str, dependencyIDsAreUnique, prj);
                    info.Add(dependency);
                }
            }

            return info.ToArray();
        }

        internal static DependencyInfo FromDependencyString(string dependencyString, bool dependencyIDsAreUnique, Microsoft.Office.Interop.MSProject.Project prj)
        {
            if (!string.IsNullOrWhiteSpace(dependencyString))
            {
                var info = new DependencyInfo();
                int uid;
                
                // When the parsed number is not already a unique ID, it is treated as a task ID in
                // prj and mapped to that task's UniqueID, so UID holds a unique ID either way.
                if (dependencyIDsAreUnique)
                    uid = MSPDependencyUtilities.GetDependencyIDInt(dependencyString);
                else
                {
                    var id = MSPDependencyUtilities.GetDependencyIDInt(dependencyString);
                    uid = prj.Tasks[id].UniqueID;
                }

                info.UID = uid;
                info.Type = MSPDependencyUtilities.GetDependencyType(dependencyString);
                info.LagString = MSPDependencyUtilities.GetDependencyLagString(dependencyString);

                return info;
            }

            return null;
        }
    }
}
