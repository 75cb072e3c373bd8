/*
 * Records one field's original and current value on a task or assignment record, as a child change
 * that can be accepted. In-code creation goes through Create, which sets the parent and both
 * values. JSON reading uses the public constructor and leaves Parent null, so Parent must be
 * assigned before any message is built. Acceptance waits until every added item it depends on has
 * been accepted.
 */
using System.Collections.Generic;
using Newtonsoft.Json;
using TalteRo.ChangeTracking.Assignments;
using TalteRo.ChangeTracking.JsonConversion;
using TalteRo.ChangeTracking.Tasks;
using OfficeOpenXml.Attributes;

namespace TalteRo.ChangeTracking
{
    public class ChangedFieldValue<T> : AcceptableTrackedChange, IAcceptableChildTrackedChange<T>, IChangedFieldValue where T : ITrackedPrjDataSheetRecord
    {
        /// <summary>
        /// A "Field" key in the JSON input is routed through this setter, so it fills both
        /// RecordedField and WriteToField.
        /// </summary>
        [JsonProperty("Field")]
        private int _oldField { set { RecordedField = value; WriteToField = value; } }

        [JsonDictionaryKey]
        [JsonProperty]
        public int RecordedField { get; private set; }
        /// <summary>
        /// Starts equal to RecordedField but can be changed on its own, and it is not serialized.
        /// </summary>
        [JsonIgnore]
        [EpplusIgnore]
        public int WriteToField { get; set; }
        [JsonIgnore]
        [EpplusIgnore]
        public T Parent { get; set; }
        [JsonProperty]
        public string OriginalValue { get; private set; }
        public string CurrentValue { get; set; }
        [EpplusIgnore]
        [JsonIgnore]
        public bool IsDifferent
        {
            get
            {
                return GetIsDifferent();
            }
        }

        /// <summary>
        /// This is an ordinary string comparison: "5" against "5" gives false, null against null
        /// gives false, and null against "" gives true.
        /// </summary>
        private bool GetIsDifferent()
        {
            if (OriginalValue == CurrentValue)
            {
                return false;
            }

            return true;
        }
        [JsonIgnore]
        [EpplusIgnore]
        public List<IAcceptableAddedItem> Contingencies { get; private set; } = new List<IAcceptableAddedItem>();
        /// <summary>
        /// A null list is treated the same as an empty one.
        /// </summary>
        public bool IsContingentOnAddedItems => Contingencies != null && Contingencies.Count > 0;
        /// <summary>
        /// Newtonsoft matches these parameter names to the recordedField and originalValue keys in
        /// the JSON, so Parent stays unset here.
        /// </summary>
        [JsonConstructor]
        public ChangedFieldValue(int recordedField, string originalValue)
        {
            RecordedField = recordedField;
            WriteToField = recordedField;
            OriginalValue = originalValue;
            InitializeBaseProperties();
        }

        private void InitializeBaseProperties()
        {
            ChangeType = TrackedChangeType.Changed;
            NodeType = TrackedChangeNodeType.FieldValue;
            // The type match is exact, so EventType keeps its default when T is any other type,
            // including a class that implements these interfaces.
            if (typeof(T) == typeof(IEditablePrjTask))
            {
                EventType = AcceptableChangeType.ChangedTaskField;
            }

            if (typeof(T) == typeof(IEditablePrjAssignment))
            {
                EventType = AcceptableChangeType.ChangedAssignmentField;
            }
        }

        /// <summary>
        /// InitializeBaseProperties sets only the base-class state, so running it first does not
        /// affect the field assignments that follow.
        /// </summary>
        private ChangedFieldValue(int recordedField, T parent, string originalValue, string currentValue)
        {
            InitializeBaseProperties();
            RecordedField = recordedField;
            WriteToField = recordedField;
            Parent = parent;
            OriginalValue = originalValue;
            CurrentValue = currentValue;
        }

        /// <summary>
        /// The wording follows the parent's own change kind; with CurrentValue "10" and a changed
        /// parent, the result is CHANGED value to "10", and every other parent change kind gives
        /// SET.
        /// </summary>
        protected override string GetChangeMessage()
        {
            if (Parent.ChangeType == TrackedChangeType.Changed)
            {
                return "CHANGED value to \"" + CurrentValue + '"';
            }
            else
            {
                return "SET value to \"" + CurrentValue + '"';
            }
        }

        /// <summary>
        /// The result is stored as explicit verbose text. For example, "Duration", "5d" and a
        /// changed assignment named "Crane" give CHANGED Duration to "5d" on the "Crane"
        /// assignment. For node types other than task and assignment, nothing is stored and the
        /// short message stays in use.
        /// </summary>
        public void SetVerboseChangeMessage(string fieldName)
        {
            if (Parent.ChangeType == TrackedChangeType.Changed)
            {
                if (Parent.NodeType == TrackedChangeNodeType.Task)
                {
                    VerboseChangeMessage = "CHANGED " + fieldName + " to \"" + CurrentValue + '"';
                }
                else if (Parent.NodeType == TrackedChangeNodeType.Assignment)
                {
                    VerboseChangeMessage = "CHANGED " + fieldName + " to \"" + CurrentValue + "\" on the \"" + (Parent as ITrackedPrjAssignment).ResourceName + "\" assignment";
                }
            }
            else
            {
                if (Parent.NodeType == TrackedChangeNodeType.Task)
                {
                    VerboseChangeMessage = "SET " + fieldName + " to \"" + CurrentValue + '"';
                }
                else if (Parent.NodeType == TrackedChangeNodeType.Assignment)
                {
                    VerboseChangeMessage = "SET " + fieldName + " to \"" + CurrentValue + "\" on the \"" + (Parent as ITrackedPrjAssignment).ResourceName + "\" assignment";
                }
            }
        }

        /// <summary>
        /// Returns only the recorded field number.
        /// </summary>
        public override string ToString()
        {
            return RecordedField.ToString();
        }

        protected override bool GetCanAccept()
        {
            // Delegates to the shared rule, so acceptance depends on the state of the
            // Contingencies list.
            return AcceptableTrackedChange.GetCanAcceptableChildAccept(this);
        }

        public static ChangedFieldValue<T> Create(int fieldConst, T parent, string originalValue, string currentValue)
        {
            return new ChangedFieldValue<T>(fieldConst, parent, originalValue, currentValue);
        }
    }
}
