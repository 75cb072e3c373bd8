/*
 * Builds the tracked-change record for a dependency link added to a task. It comes either from
 * JSON through the constructor or from a DependencyInfo through the two factory methods. The
 * project-aware factory looks up the linked task's tracking ID and hands off to the string
 * overload. That overload copies the lag and type onto the new object and sets the parent task,
 * which GetChangeMessage later reads.
 */
using MSProjectUtilities;
using Newtonsoft.Json;
using System;
using PJ = Microsoft.Office.Interop.MSProject;

namespace TalteRo.ChangeTracking
{
	public class AddedPrjDependency : Dependnecies.EditablePrjDependency
	{
		[JsonConstructor]
		public AddedPrjDependency(int nativeUniqueID, string trackingUniqueID, MSPDependencyDirection direction)
		{
			NativeUniqueID = nativeUniqueID;
			TrackingUniqueID = trackingUniqueID;
			Direction = direction;

			// The kind fields are fixed here rather than passed in, so a deserialized object is
			// also classed as an added dependency.
			ChangeType = TrackedChangeType.Added;
			EventType = AcceptableChangeType.AddedDependency;
			NodeType = TrackedChangeNodeType.Dependency;
		}


		protected override string GetChangeMessage()
		{
			string nativeNames = Parent.TrackingUniqueID;

			// Parent must be set before this runs, or the first line throws; the factories set it,
			// but an object built only through the constructor has none.
			return "ADDED " + TrackingUniqueID + " as " + MSPDependencyUtilities.CombineDependencyTypeAndLagString(CurrentType, GetFixedLagString(CurrentLagString))
				+ " " + string.Format("{0} to {1}", Direction, nativeNames);
		}

		/// <summary>
		/// Resolves the linked task by its unique ID, depInfo.UID, then
		/// reads its tracking ID from trackingUIDField.
		/// </summary>
		internal static AddedPrjDependency FromDependencyInfo(DependencyInfo depInfo, PJ.Project prj, PJ.PjField trackingUIDField, Tasks.IEditablePrjTask parent, MSPDependencyDirection depDir)
		{
			string depTrackingUID = Recording.BRASATECChangeRecorder2.GetTrackingUniqueID(prj.Tasks.UniqueID[depInfo.UID], trackingUIDField);

			return FromDependencyInfo(depInfo, depTrackingUID, parent, depDir);
		}
		internal static AddedPrjDependency FromDependencyInfo(DependencyInfo depInfo, string trackingUID, Tasks.IEditablePrjTask parent, MSPDependencyDirection depDir)
		{
			return new AddedPrjDependency(depInfo.UID, trackingUID, depDir) { Parent = parent, CurrentLagString = depInfo.LagString, CurrentType = depInfo.Type };
		}
	}
}
