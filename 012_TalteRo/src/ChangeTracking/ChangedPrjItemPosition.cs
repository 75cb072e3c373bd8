/*
 * Records a task's move in the list by keeping the tracking IDs of its neighbours before and after
 * the move; only a change in the task above counts as a move, and the message names the new task
 * above.
 */
using System;

namespace TalteRo.ChangeTracking
{
	public class ChangedPrjItemPosition : AcceptableTrackedChange
	{
		public string OriginalAboveTaskTrackingUniqueID { get; set; }
		public string OriginalBelowTaskTrackingUniqueID { get; set; }
		public string CurrentAboveTaskTrackingUniqueID { get; set; }
		public string CurrentBelowTaskTrackingUniqueID { get; set; }
		public bool HasChangedPosition { get { return GetHasChangedPosition(); } }
		public ITrackedPrjTopLevelItem Parent { get; set; }

		public ChangedPrjItemPosition()
		{
			InitalizeProperties();
		}
		public ChangedPrjItemPosition(ITrackedPrjTopLevelItem parent)
		{
			Parent = parent;
			InitalizeProperties();
		}

		private void InitalizeProperties()
		{
			ChangeType = TrackedChangeType.Changed;
		}

		/// <summary>
		/// string.Equals compares ordinally, and two nulls are equal, so an item with no above ID
		/// on either side reports no move; the below IDs are not consulted.
		/// </summary>
		private bool GetHasChangedPosition()
		{
			if (!string.Equals(CurrentAboveTaskTrackingUniqueID, OriginalAboveTaskTrackingUniqueID))
				return true;

			return false;
		}

		/// <summary>
		/// Returns an empty string rather than null when the item has not moved; in the moved case
		/// Parent must be set or this throws.
		/// </summary>
		protected override string GetChangeMessage()
		{
			if (HasChangedPosition)
				return "MOVED " + Parent.TrackingUniqueID + " underneath " + CurrentAboveTaskTrackingUniqueID;

			return string.Empty;
		}
	}
}
