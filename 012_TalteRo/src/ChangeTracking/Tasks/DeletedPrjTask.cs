/*
 * Records that a task was deleted. It holds the task's IDs and produces a "DELETED task <tracking
 * ID>" message.
 */
using Microsoft.Office.Interop.MSProject;
using Newtonsoft.Json;

namespace TalteRo.ChangeTracking.Tasks
{
    public class DeletedPrjTask : AcceptableTrackedPrjTask
    {
        [JsonConstructor]
        public DeletedPrjTask(int nativeUniqueID, string trackingUniqueID)
        {
            this.NativeUniqueID = nativeUniqueID;
            this.TrackingUniqueID = trackingUniqueID;
            this.InitializeBaseProperties();
        }

        /// <summary>
        /// Keeps only the native ID, so TrackingUniqueID stays null and the message ends after
        /// "DELETED task " until an ID is set.
        /// </summary>
        public DeletedPrjTask(Task t)
        {
            this.NativeUniqueID = t.UniqueID;
            this.InitializeBaseProperties();
        }

        private void InitializeBaseProperties()
        {
            this.ChangeType = TrackedChangeType.Deleted;
            this.EventType = AcceptableChangeType.DeletedTask;
            this.NodeType = TrackedChangeNodeType.Task;
        }

        protected override string GetChangeMessage()
        {
            return "DELETED task " + this.TrackingUniqueID;
        }
    }
}
