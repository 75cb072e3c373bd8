/*
 * Models project-plan assignments as tracked changes that Newtonsoft.Json can serialize. The
 * abstract base holds the parent task, which is kept out of JSON, along with the assignment's
 * native ID and resource details read from a Project interop Resource. The deleted-assignment
 * subclass sets its change, node and event kinds in both constructors. It builds instances either
 * from a live interop assignment or by copying another tracked assignment.
 */
using MSProjectUtilities.Extensions;
using Newtonsoft.Json;
using TalteRo.ChangeTracking.Tasks;

namespace TalteRo.ChangeTracking.Assignments {
    public class DeletedPrjAssignment : AcceptableTrackedPrjAssignment {
        public DeletedPrjAssignment() {
            InitializeBaseProperties();
        }

        /// <summary>
        /// Newtonsoft picks this constructor when deserializing and matches the JSON NativeUniqueID
        /// value to the parameter by name.
        /// </summary>
        [JsonConstructor]
        public DeletedPrjAssignment(int nativeUniqueID) {
            NativeUniqueID = nativeUniqueID;
            InitializeBaseProperties();
        }

        /// <summary>
        /// Both constructors call this, so deserialized and newly built instances carry the same
        /// three kinds.
        /// </summary>
        private void InitializeBaseProperties() {
            ChangeType = TrackedChangeType.Deleted;
            NodeType = TrackedChangeNodeType.Assignment;
            EventType = AcceptableChangeType.DeletedAssignment;
        }

        protected override string GetChangeMessage() {
            return $@"DELETED Assignment ""{ResourceName}""";
        }

        /// <summary>
        /// The generic factory sets Parent and the resource fields but not the ID, so the ID is
        /// added here from the assignment's unique ID plus the seed value.
        /// </summary>
        public static DeletedPrjAssignment FromAssignment(Microsoft.Office.Interop.MSProject.Assignment asg, IEditablePrjTask parent, Microsoft.Office.Interop.MSProject.PjField resourceTrackingUIDField) {
            DeletedPrjAssignment deletedAsg = TrackedPrjAssignment.FromAssignment<DeletedPrjAssignment>(asg, parent, resourceTrackingUIDField);
            deletedAsg.NativeUniqueID = asg.UniqueIDWithSeedValueAdded();
            return deletedAsg;
        }

        /// <summary>
        /// Copies only the stored fields of an existing tracked assignment, with no interop calls.
        /// </summary>
        public static DeletedPrjAssignment FromTrackedAssignment(ITrackedPrjAssignment asg) {
            return new DeletedPrjAssignment() {
                Parent = asg.Parent
                ,NativeUniqueID = asg.NativeUniqueID
                ,ResourceName = asg.ResourceName
                ,ResourceNativeUniqueID = asg.ResourceNativeUniqueID
                ,ResourceTrackingUniqueID = asg.ResourceTrackingUniqueID
                ,ResourceType = asg.ResourceType
            };
        }
    }

    public abstract class TrackedPrjAssignment : TrackedChange, ITrackedPrjAssignment {
        /// <summary>
        /// Parent is not written to JSON, so a deserialized instance has Parent null until it is
        /// assigned.
        /// </summary>
        [JsonIgnore]
        public IEditablePrjTask Parent { get; set; }

        [TalteRo.ChangeTracking.JsonConversion.JsonDictionaryKey]
        [JsonProperty]
        public int NativeUniqueID { get; protected set; }

        [JsonProperty]
        public int ResourceNativeUniqueID { get; protected set; }

        [JsonProperty]
        public string ResourceTrackingUniqueID { get; protected set; }
        [JsonProperty]
        public string ResourceName { get; protected set; }
        [JsonProperty]
        public Microsoft.Office.Interop.MSProject.PjResourceTypes ResourceType { get; protected set; }

        public DataSheetRecordEntity EntityType => DataSheetRecordEntity.Assignment;

        public void UpdateNativeUniqueID(int nativeUniqueID) {
            NativeUniqueID = nativeUniqueID;
        }

        public override string ToString() {
            // A null, empty or whitespace-only name falls back to the base text.
            if (!string.IsNullOrWhiteSpace(ResourceName)) return ResourceName;
            return base.ToString();
        }

        public void ChangeResourceInfo(Microsoft.Office.Interop.MSProject.Resource r, Microsoft.Office.Interop.MSProject.PjField resourceTrackingUIDField) {
            // With no resource, all resource fields keep their current values, which are 0 or null
            // on a new instance.
            if (r == null) return;

            ResourceNativeUniqueID = r.UniqueID;
            ResourceName = r.Name;
            ResourceType = r.Type;
            ResourceTrackingUniqueID = r.GetField(resourceTrackingUIDField);
        }

        /// <summary>
        /// Creates T1 through its parameterless constructor and leaves NativeUniqueID at its
        /// default for the caller to set.
        /// </summary>
        internal static T1 FromAssignment<T1>(Microsoft.Office.Interop.MSProject.Assignment asg, IEditablePrjTask parent, Microsoft.Office.Interop.MSProject.PjField resourceTrackingUIDField) where T1 : ITrackedPrjAssignment, new() {
            Microsoft.Office.Interop.MSProject.Resource r = asg.Resource;

            T1 trackedAsg = new T1 {
                Parent = parent
            };
            trackedAsg.ChangeResourceInfo(r, resourceTrackingUIDField);
            return trackedAsg;
        }
    }
}
