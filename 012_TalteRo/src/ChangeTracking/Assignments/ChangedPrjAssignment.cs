/*
 * Describes an existing assignment whose fields changed. It holds the changed values keyed by int
 * and serializes them through the field-value dictionary converter. Both constructors mark the
 * change as Changed and Assignment.
 */
using MSProjectUtilities.Extensions;
using Newtonsoft.Json;
using TalteRo.ChangeTracking.JsonConversion;
using System.Collections.Generic;

namespace TalteRo.ChangeTracking.Assignments
{
    public class ChangedPrjAssignment : TrackedPrjAssignment, IEditablePrjAssignment
    {
        /* IEditablePrjAssignment */
        [JsonConverter(typeof(ChangedAssignmentFieldValuesDictionaryConverter))]
        public Dictionary<int, ChangedFieldValue<IEditablePrjAssignment>> ChangedFieldValues { get; set; } = new Dictionary<int, ChangedFieldValue<IEditablePrjAssignment>>();


        /// <summary>
        /// Sets the same two values as InitializeBaseProperties, written out inline.
        /// </summary>
        public ChangedPrjAssignment()
        {
            this.ChangeType = TrackedChangeType.Changed;
            this.NodeType = TrackedChangeNodeType.Assignment;
        }

        [JsonConstructor]
        public ChangedPrjAssignment(int nativeUniqueID)
        {
            this.NativeUniqueID = nativeUniqueID;

            this.InitializeBaseProperties();
        }

        private void InitializeBaseProperties()
        {
            // TrackedPrjChange
            this.ChangeType = TrackedChangeType.Changed;
            this.NodeType = TrackedChangeNodeType.Assignment;
        }

        public static ChangedPrjAssignment FromAssignment(Microsoft.Office.Interop.MSProject.Assignment asg, Tasks.IEditablePrjTask parent, Microsoft.Office.Interop.MSProject.PjField resourceTrackingUIDField)
        {
            var result = TrackedPrjAssignment.FromAssignment<ChangedPrjAssignment>(asg, parent, resourceTrackingUIDField);
            // As in the added case, NativeUniqueID is reassigned from UniqueIDWithSeedValueAdded
            // after the factory returns.
            result.NativeUniqueID = asg.UniqueIDWithSeedValueAdded();

            return result;
        }
    }
}
