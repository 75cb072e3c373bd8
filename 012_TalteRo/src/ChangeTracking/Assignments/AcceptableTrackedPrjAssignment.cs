/*
 * Base for assignment changes that can be accepted, recording which MS Project resource the
 * assignment used and linking it to its parent task. ChangeResourceInfo copies the resource's
 * unique ID, name, type and custom-field tracking ID, and ToString prefers the stored name. Parent
 * is kept out of JSON, so a deserialized instance has no parent until one is assigned.
 */
using Newtonsoft.Json;
using OfficeOpenXml.Attributes;
using TalteRo.ChangeTracking.JsonConversion;
using TalteRo.ChangeTracking.Tasks;
using System.Collections.Generic;

namespace TalteRo.ChangeTracking.Assignments
{
    public abstract class AcceptableTrackedPrjAssignment : AcceptableTrackedChange, ITrackedPrjAssignment, IAcceptableChildTrackedChange<IEditablePrjTask>
    {
        /* ITrackedPrjAssignment */
        [JsonIgnore]
        public IEditablePrjTask Parent { get; set; }

        /// <summary>
        /// NativeUniqueID is the key that the dictionary converters read when assignment
        /// collections are written or rebuilt from arrays.
        /// </summary>
        [JsonDictionaryKey]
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

        [JsonIgnore]
        public DataSheetRecordEntity EntityType => DataSheetRecordEntity.Assignment;

        [JsonIgnore]
        [EpplusIgnore]
        public bool IsContingentOnAddedItems => this.Contingencies != null && this.Contingencies.Count > 0;

        [JsonIgnore]
        [EpplusIgnore]
        public List<IAcceptableAddedItem> Contingencies { get; private set; } = new List<IAcceptableAddedItem>();

        public void UpdateNativeUniqueID(int nativeUniqueID)
        {
            this.NativeUniqueID = nativeUniqueID;
        }

        public void ChangeResourceInfo(Microsoft.Office.Interop.MSProject.Resource r, Microsoft.Office.Interop.MSProject.PjField resourceTrackingUIDField)
        {
            // A null resource leaves all four resource fields as they were.
            if (r == null)
            {
                return;
            }

            this.ResourceNativeUniqueID = r.UniqueID;
            this.ResourceName = r.Name;
            this.ResourceType = r.Type;
            this.ResourceTrackingUniqueID = r.GetField(resourceTrackingUIDField);
        }

        public override string ToString()
        {
            if (!string.IsNullOrWhiteSpace(this.ResourceName))
            {
                return this.ResourceName;
            }

            return base.ToString();
        }

        protected override bool GetCanAccept()
        {
            return AcceptableTrackedChange.GetCanAcceptableChildAccept<IEditablePrjTask>(this);
        }
    }
}
