/*
 * Models one link between a task in this schedule and a task in another project file, and can
 * remove that link from Project's task fields. Delete picks the local task by ExternalTaskSide,
 * splits its comma-separated unique-ID predecessor or successor list, drops every entry naming the
 * external task's path and unique ID, and writes the joined list back. Properties marked
 * EpplusTableColumn become export columns in their Order, while EpplusIgnore ones, including the
 * COM Task references, stay out of the table.
 */
using Microsoft.Office.Interop.MSProject;
using OfficeOpenXml.Attributes;
using Prism.Mvvm;
using System;
using System.Collections.Generic;
using System.Linq;

namespace MSProjectUtilities.MultiProject
{
    /// <summary>
    /// Thrown by Delete when the dependency can't be removed automatically, with the reason given
    /// in the message.
    /// </summary>
    public class CannotDeleteExternalDependencyException : System.Exception
    {
        public CannotDeleteExternalDependencyException(string message)
            : base(message)
        {
            
        }
    }
    public class ExternalDependency : BindableBase
    {
        [EpplusIgnore]
        public MSPDependencyDirection ExternalTaskSide { get; set; }
        [EpplusIgnore]
        public int ExternalTaskUniqueID { get; set; }
        [EpplusIgnore]
        public Task ExternalTask { get; set; }
        [EpplusTableColumn(Header = "Predecessor Native UID", Order = 1)]
        public int? FromNativeUniqueID { get; set; }
        [EpplusIgnore]
        public int? FromMasterUniqueID { get; set; }
        [EpplusTableColumn(Header = "Predecessor Name", Order = 6)]
        public string FromName { get; set; }
        [EpplusTableColumn(Header = "Predecessor Project File Path", Order = 4)]
        public string FromProjectFilePath { get; set; }
        [EpplusTableColumn(Header = "Predecessor Project Name", Order = 5)]
        public string FromProjectName { get { return System.IO.Path.GetFileNameWithoutExtension(FromProjectFilePath); } }
        [EpplusIgnore]
        public int FromPercentComplete { get; set; }
        [EpplusTableColumn(Header = "Successor Native UID", Order = 8)]
        public int? ToNativeUniqueID { get; set; }
        [EpplusIgnore]
        public int? ToMasterUniqueID { get; set; }
        [EpplusTableColumn(Header = "Successor Name", Order = 12)]
        public string ToName { get; set; }
        [EpplusTableColumn(Header = "Successor Project File Path", Order = 10)]
        public string ToProjectFilePath { get; set; }
        [EpplusTableColumn(Header = "Successor Project Name", Order = 11)]
        public string ToProjectName { get { return System.IO.Path.GetFileNameWithoutExtension(ToProjectFilePath); } }
        [EpplusIgnore]
        public int ToPercentComplete { get; set; }
        [EpplusIgnore]
        public PjTaskLinkType Type { get; set; }
        [EpplusIgnore]
        public int Lag { get; set; }
        [EpplusIgnore]
        public PjFormatUnit LagType { get; set; }
        [EpplusIgnore]
        public int DrivingSlack { get; set; }
        [EpplusIgnore]
        public bool IsValid { get; set; }
        [EpplusTableColumn(Order = 17)]
        public InvalidExternalDependencyReason Issue { get; set; }
        [EpplusIgnore]
        public Task From { get; set; }
        [EpplusIgnore]
        public Task To { get; set; }

        public void Delete()
        {
            // A project that could not be found blocks deletion before any task field is read or
            // changed.
            if (this.Issue == InvalidExternalDependencyReason.ProjectCouldNotBeFound)
            {
                throw new CannotDeleteExternalDependencyException("Cannot delete external dependency because the project that contains it could not be found. External Dependency will need to be manually deleted");
            }

            string thisProjectPath, thisTaskID, externalTaskIDAndPath;
            List<string> dependsOnUniqueIDs;
            string dependsOnUniqueIDsString;

            // The link is listed on the task in this schedule: when the external task is the
            // predecessor, entries are removed from To's predecessors, otherwise from From's successors.
            if (this.ExternalTaskSide == MSPDependencyDirection.Predecessor)
            {
                thisProjectPath = this.FromProjectFilePath;
                thisTaskID = this.FromNativeUniqueID?.ToString() ?? "";
                // Entries take the form path, separator, unique ID, so path C:\Plans\Build.mpp
                // with ID 12 gives C:\Plans\Build.mpp\12. A null ID leaves only the path and
                // separator.
                externalTaskIDAndPath = $"{thisProjectPath}{System.IO.Path.DirectorySeparatorChar}{thisTaskID}";
                dependsOnUniqueIDs = this.To.UniqueIDPredecessors.Split(',').ToList();
            }
            else
            {
                thisProjectPath = this.ToProjectFilePath;
                thisTaskID = this.ToNativeUniqueID?.ToString() ?? "";
                externalTaskIDAndPath = $"{thisProjectPath}{System.IO.Path.DirectorySeparatorChar}{thisTaskID}";
                dependsOnUniqueIDs = this.From.UniqueIDSuccessors.Split(',').ToList();
            }

            // Walks backwards so RemoveAt doesn't shift entries not yet visited. Every matching
            // entry is removed, duplicates included, and unmatched entries keep their order.
            for (int i = dependsOnUniqueIDs.Count - 1; i >= 0; i--)
            {
                // Case is ignored because Windows paths are case-insensitive. A type/lag suffix may
                // follow the ID, so the entry matches when no further digit follows it.
                string entry = dependsOnUniqueIDs[i];
                // For key C:\Plans\Build.mpp\12, an entry that is exactly the key, or the key
                // followed by a non-digit suffix, is removed, while C:\Plans\Build.mpp\123 stays
                // because it names another task.
                if (entry.StartsWith(externalTaskIDAndPath, StringComparison.OrdinalIgnoreCase)
                    && (entry.Length == externalTaskIDAndPath.Length || !char.IsDigit(entry[externalTaskIDAndPath.Length])))
                {
                    dependsOnUniqueIDs.RemoveAt(i);
                }
            }

            // If nothing matched, the same text is written back, and an empty field splits to one
            // empty entry that rejoins as empty.
            dependsOnUniqueIDsString = string.Join(",", dependsOnUniqueIDs);

            // Writes to the same task field that was read above, so both branches must stay in
            // step.
            if (this.ExternalTaskSide == MSPDependencyDirection.Predecessor)
            {
                this.To.UniqueIDPredecessors = dependsOnUniqueIDsString;
            }
            else
            {
                this.From.UniqueIDSuccessors = dependsOnUniqueIDsString;
            }
        }
    }
}
