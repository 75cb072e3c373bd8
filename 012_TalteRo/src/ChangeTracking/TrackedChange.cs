/*
 * Keeps the change kind and node kind that subclasses set, hidden from JSON and EPPlus, and adds
 * property-change notification from the Prism base class.
 */
using Newtonsoft.Json;
using OfficeOpenXml.Attributes;
using Prism.Mvvm;

namespace TalteRo.ChangeTracking
{
    public abstract class TrackedChange : BindableBase, ITrackedChange
    {
        [JsonIgnore]
        [EpplusIgnore]
        public TrackedChangeType ChangeType { get; protected set; }
        [JsonIgnore]
        [EpplusIgnore]
        public TrackedChangeNodeType NodeType { get; protected set; }
    }
}
