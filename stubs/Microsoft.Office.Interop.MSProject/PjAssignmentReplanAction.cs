// Stands in for the MS Project interop assembly: the assignment replan enum (from 019).
using System;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.MSProject
{
	/// <summary>
	/// This enum's GUID differs from the field enum's GUID, but it shares the same TypeIdentifier
	/// scope. Both values must match the type library for the embedded type to be treated as
	/// equivalent.
	/// </summary>
	[Guid("96A31879-912B-40D1-876D-155FF75A217F")]
	public enum PjAssignmentReplanAction
	{
		/// <summary>
		/// Both members use implicit values, 0 and 1, so swapping their order would swap the
		/// replanning behaviour passed to the application.
		/// </summary>
		pjConstrainToMaxUnitsByIncreasingDuration,
		pjConstrainToMaxUnitsByDecreasingWork
	}
}
