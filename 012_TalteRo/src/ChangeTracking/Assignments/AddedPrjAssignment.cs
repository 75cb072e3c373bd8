/*
 * Describes an assignment added since tracking began, and carries its own changed field values.
 * Both constructors mark the change as Added, Assignment and AddedAssignment. FromAssignment
 * builds an instance from a live assignment through the shared TrackedPrjAssignment factory.
 */
using MSProjectUtilities.Extensions;
using Newtonsoft.Json;
using TalteRo.ChangeTracking.JsonConversion;
using System.Collections.Generic;

namespace TalteRo.ChangeTracking.Assignments
{
    public class AddedPrjAssignment : AcceptableTrackedPrjAssignment, IEditablePrjAssignment, IAcceptableAddedItem
    {
        /* IEditablePrjAssignment */
        [JsonConverter(typeof(ChangedAssignmentFieldValuesDictionaryConverter))]
        public Dictionary<int, ChangedFieldValue<IEditablePrjAssignment>> ChangedFieldValues { get; set; } = new Dictionary<int, ChangedFieldValue<IEditablePrjAssignment>>();

        public AddedPrjAssignment()
        {
            this.InitializeBaseProperties();
        }

        /// <summary>
        /// Json.NET calls this constructor and passes the JSON value that matches the
        /// nativeUniqueID parameter name.
        /// </summary>
        [JsonConstructor]
        public AddedPrjAssignment(int nativeUniqueID)
        {
            this.NativeUniqueID = nativeUniqueID;

            this.InitializeBaseProperties();
        }

        private void InitializeBaseProperties()
        {
            // TrackedPrjChange
            this.ChangeType = TrackedChangeType.Added;
            this.NodeType = TrackedChangeNodeType.Assignment;

            // AcceptableTrackedChange
            this.EventType = AcceptableChangeType.AddedAssignment;
        }

        protected override string GetChangeMessage()
        {
            // For a resource named Crane this yields: ADDED assignment "Crane".
            return $"ADDED assignment \"{this.ResourceName}\"";
        }

        public static AddedPrjAssignment FromAssignment(Microsoft.Office.Interop.MSProject.Assignment asg, Tasks.IEditablePrjTask parent, Microsoft.Office.Interop.MSProject.PjField resourceTrackingUIDField)
        {
            var result = TrackedPrjAssignment.FromAssignment<AddedPrjAssignment>(asg, parent, resourceTrackingUIDField);
            // The key is taken from UniqueIDWithSeedValueAdded after the shared factory returns.
            result.NativeUniqueID = asg.UniqueIDWithSeedValueAdded();

            return result;
        }
    }
}
