/*
 * Builds the tracked-change record for a dependency link removed from a task, either through the
 * JSON constructor or through two factories. The project-aware factory finds the linked task by
 * depInfo.UID to read its tracking ID, then hands off to the overload that takes IDs. That
 * overload sets the Parent used by the message.
 */
using MSProjectUtilities;
using Newtonsoft.Json;
using System.Linq;
using PJ = Microsoft.Office.Interop.MSProject;

namespace TalteRo.ChangeTracking
{
	public class DeletedPrjDependency : TrackedPrjDependency
	{
		[JsonConstructor]
		public DeletedPrjDependency(int nativeUniqueID, string trackingUniqueID, MSPDependencyDirection direction)
		{
			NativeUniqueID = nativeUniqueID;
			TrackingUniqueID = trackingUniqueID;
			Direction = direction;

			InitializeBaseProperties();
		}

		private void InitializeBaseProperties()
		{
			ChangeType = TrackedChangeType.Deleted;
			NodeType = TrackedChangeNodeType.Dependency;
			EventType = AcceptableChangeType.DeletedDependency;
		}

		protected override string GetChangeMessage()
		{
			// For example, direction D, tracking ID B and parent A give "DELETED D B from A";
			// Parent must be set first.
			return string.Format("DELETED {0} {1} from {2}", Direction, TrackingUniqueID, Parent.TrackingUniqueID);
		}

		internal static DeletedPrjDependency FromDependencyInfo(DependencyInfo depInfo, PJ.Project prj, PJ.PjField trackingUIDField, Tasks.IEditablePrjTask parent, MSPDependencyDirection depDir)
		{
			string depTrackingUID = Recording.BRASATECChangeRecorder2.GetTrackingUniqueID(prj.Tasks.UniqueID[depInfo.UID], trackingUIDField);

			return FromDependencyInfo(depInfo.UID, depTrackingUID, parent, depDir);
		}
		/// <summary>
		/// Unlike the added case, only the IDs and direction are kept; lag and type from the
		/// dependency are not stored.
		/// </summary>
		internal static DeletedPrjDependency FromDependencyInfo(int nativeUID, string trackingUID, Tasks.IEditablePrjTask parent, MSPDependencyDirection depDir)
		{
			return new DeletedPrjDependency(nativeUID, trackingUID, depDir) { Parent = parent };
		}
	}
}
