/*
 * Lightweight resource description used to compare resources recorded in tracking data with
 * resources in the open project. FromResource reads one from a live resource and
 * FromTrackedAssignment reads one from a tracked assignment. Equals compares them by name and type
 * only.
 */
using Microsoft.Office.Interop.MSProject;
using TalteRo.ChangeTracking.Assignments;
using TalteRo.ChangeTracking.Tasks;
using System;

namespace TalteRo.ChangeTracking.Importing
{
    internal class ResourceInfo
    {
        internal int NativeUniqueID { get; set; }
        internal string TrackingUniqueID { get; set; }
        internal string ResourceName { get; set; }
        internal PjResourceTypes ResourceType { get; set; }

        /// <summary>
        /// Two instances are equal when their names match ignoring case and their types are equal.
        /// Both IDs are ignored, so Crane and CRANE of the same type compare equal.
        /// </summary>
        public override bool Equals(object obj)
        {
            ResourceInfo r = obj as ResourceInfo;

            if (r == null)
            {
                return false;
            }

            if (!this.ResourceName.Equals(r.ResourceName, StringComparison.OrdinalIgnoreCase))
            {
                return false;
            }

            if (this.ResourceType != r.ResourceType)
            {
                return false;
            }

            return true;
        }

        public override string ToString()
        {
            if (!String.IsNullOrWhiteSpace(this.ResourceName))
            {
                return this.ResourceName;
            }

            return base.ToString();
        }

        public static ResourceInfo FromResource(Resource res, PjField trackingUniqueIDField)
        {
            var trackingUniqueID = res.GetField(trackingUniqueIDField);
            if (String.IsNullOrWhiteSpace(trackingUniqueID))
            {
                // A blank tracking field falls back to the native UniqueID as text.
                trackingUniqueID = res.UniqueID.ToString();
            }

            return new ResourceInfo()
            {
                NativeUniqueID = res.UniqueID,
                TrackingUniqueID = trackingUniqueID,
                ResourceName = res.Name,
                ResourceType = res.Type
            };
        }

        /// <summary>
        /// NativeUniqueID is set to -1 here; Equals never reads it, so it does not affect matching.
        /// </summary>
        public static ResourceInfo FromTrackedAssignment(ITrackedPrjAssignment trackedAssignment)
        {
            return new ResourceInfo()
            {
                NativeUniqueID = -1,
                TrackingUniqueID = trackedAssignment.ResourceTrackingUniqueID,
                ResourceName = trackedAssignment.ResourceName,
                ResourceType = trackedAssignment.ResourceType
            };
        }
    }



}
