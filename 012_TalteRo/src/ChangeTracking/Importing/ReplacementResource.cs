/*
 * Bindable description of a project resource offered as a replacement. FromResource builds it from
 * a live MS Project resource, and it is shown as tracking ID and name.
 */
using Microsoft.CSharp.RuntimeBinder;
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using Prism.Mvvm;
using TalteRo.ChangeTracking.Tasks;
using System;
using System.Globalization;

namespace TalteRo.ChangeTracking.Importing
{
    public class ReplacementResource : BindableBase
    {
        private bool _isSelected;

        /// <summary>
        /// Only FromResource assigns this, through its private setter.
        /// </summary>
        public int NativeUniqueID { get; private set; }

        public string TrackingUniqueID { get; set; }

        public string Name { get; set; }

        public MSPResourceType Type { get; set; }

        public string Group { get; set; }

        public string Code { get; set; }

        public double MaxUnits { get; set; }

        public string StandardRate { get; set; }

        public string Calendar { get; set; }

        public override string ToString()
        {
            if (!string.IsNullOrWhiteSpace(this.Name))
            {
                // Tracking ID and name are separated by a tab, for example R12, then a tab, then
                // Crane.
                return this.TrackingUniqueID + "\t" + this.Name;
            }
            
            return base.ToString();
        }

        public bool IsSelected
        {
            get => _isSelected;
            set => SetProperty(ref _isSelected, value);
        }

        public static ReplacementResource FromResource(Microsoft.Office.Interop.MSProject.Resource r, PjField trackingUIDField)
        {
            var trackingID = r.GetField(trackingUIDField);
            // A resource with a blank tracking field falls back to its native UniqueID as text, so
            // 42 becomes "42".
            if (String.IsNullOrWhiteSpace(trackingID))
            {
                trackingID = r.UniqueID.ToString();
            }

            // The type name loses its pjResourceType prefix before parsing, so
            // pjResourceTypeMaterial becomes Material; Enum.Parse throws if MSPResourceType has no
            // member with that name.
            return new ReplacementResource()
            {
                NativeUniqueID = r.UniqueID,
                TrackingUniqueID = trackingID,
                Name = r.Name,
                Type = (MSPResourceType)System.Enum.Parse(typeof(MSPResourceType), r.Type.ToString().Replace("pjResourceType", "")),
                Group = r.Group,
                Code = r.Code,
                MaxUnits = r.MaxUnits,
                StandardRate = r.StandardRate,
                Calendar = r.BaseCalendar
            };
        }
    }
}
