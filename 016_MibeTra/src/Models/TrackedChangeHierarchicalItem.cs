/*
 * Tree row for tracked changes shown in a hierarchical grid, wrapping one acceptable tracked
 * change. Some values are computed on each read, such as Level, HasTrackedChange, DisplayName and
 * VerboseChangeDescription, and raise no change notification. ChangeDescription and
 * ChangeStatusMessage are stored copies that stay stale until RefreshChangeDescription or
 * RefreshChangeStatusMessage runs. Assigning TrackedChange alone does not update them, so callers
 * refresh after changing or accepting a change. The wait indicator and information properties
 * complete the two interfaces the row implements.
 */
using CyraVik.WPF.Extended;
using CyraVik.WPF.Extended.BRASATECDataGridModels;
using TalteRo.ChangeTracking;
using System.ComponentModel;

namespace MibeTra.Models
{
    public class TrackedChangeHierarchicalItem:BRASATECHierarchicalItem, IWaitIndicatorItem, IMoreInformationLink
    {
        private string _changeDescription;
        /// <summary>
        /// The attributes give this column its display name and a "See details" link handled by the
        /// named editor type.
        /// </summary>
        [MoreInformationLink("See details", typeof(TrackedChangeMoreInformationLinkEditor))]
        [Description("Change Description")]
        public string ChangeDescription
        {
            get
            {
                return _changeDescription;
            }
            set
            {
                SetProperty(ref _changeDescription, value);
            }
        }

        /// <summary>
        /// Read straight from TrackedChange each time; empty when there is no change.
        /// </summary>
        public string VerboseChangeDescription
        {
            get
            {
                return GetVerboseChangeDescription();
            }
        }

        private string _changeStatusMessage;
        public string ChangeStatusMessage
        {
            get
            {
                return _changeStatusMessage;
            }
            set
            {
                SetProperty(ref _changeStatusMessage, value);
            }
        }

        private bool _changeAccepted;
        public bool ChangeAccepted
        {
            get
            {
                return _changeAccepted;
            }
            set
            {
                SetProperty(ref _changeAccepted, value);
            }
        }

        private string _changeNumber;
        public string ChangeNumber
        {
            get
            {
                return _changeNumber;
            }
            set
            {
                SetProperty(ref _changeNumber, value);
            }
        }

        /// <summary>
        /// Counts depth by walking Parent links on every read, so moving the item to another parent
        /// changes this value without a notification.
        /// </summary>
        public int Level
        {
            get
            {
                return GetHierarchyLevel();
            }
        }

        public bool HasTrackedChange
        {
            get
            {
                return GetHasTrackedChange();
            }
        }

        /// <summary>
        /// Setting this does not update ChangeDescription or ChangeStatusMessage; call the refresh
        /// methods afterwards.
        /// </summary>
        private IAcceptableTrackedChange _trackedChange;
        public IAcceptableTrackedChange TrackedChange
        {
            get
            {
                return _trackedChange;
            }
            set
            {
                SetProperty(ref _trackedChange, value);
            }
        }


        public string DisplayName
        {
            get
            {
                return GetDisplayName();
            }
        }

        private string GetVerboseChangeDescription()
        {
            if (TrackedChange == null)
            {
                return string.Empty;
            }

            return TrackedChange.VerboseChangeMessage;
        }

        private string GetDisplayName()
        {
            return Name;
        }

        /// <summary>
        /// Sets the name shown by the wait indicator for this kind of item.
        /// </summary>
        public TrackedChangeHierarchicalItem()
        {
            WaitIndicatorName = "Tracked Changes";
        }

        /// <summary>
        /// Copies the verbose message into the stored ChangeDescription, or clears it to empty when
        /// there is no tracked change.
        /// </summary>
        public void RefreshChangeDescription()
        {
            if(TrackedChange == null)
            {
                ChangeDescription = string.Empty;
                return;
            }
            ChangeDescription = TrackedChange.VerboseChangeMessage;
        }

        /// <summary>
        /// Maps the change's Accepted flag to "Accepted" or "Not Accepted", and uses an empty
        /// message when there is no tracked change.
        /// </summary>
        public void RefreshChangeStatusMessage()
        {
            if(TrackedChange == null)
            {
                ChangeStatusMessage = string.Empty;
                return;
            }

            if(TrackedChange.Accepted)
            {
                ChangeStatusMessage = "Accepted";
            }
            else
            {
                ChangeStatusMessage = "Not Accepted";
            }
        }

        private bool GetHasTrackedChange()
        {
            return TrackedChange != null;
        }

        /// <summary>
        /// A root item with no parent returns 1; one parent that itself has no parent gives 2,
        /// because each ancestor walked adds one.
        /// </summary>
        private int GetHierarchyLevel()
        {
            ISSIHierarchicalItem currentItem = Parent;
            int retval = 1;
            if(currentItem == null)
            {
                return retval;
            }

            while (currentItem != null) {
                retval++;
                currentItem = currentItem.Parent;
            }
            return retval;
        }

        /// <summary>
        /// These three auto-properties fulfil the implemented interfaces; the constructor sets only
        /// WaitIndicatorName, and the other two start as false.
        /// </summary>
        public string WaitIndicatorName { get; set; }
        public bool MustHaveChildren { get; set; }
        public bool CondenseInformation { get; set; }
    }
}
