using System.Collections.Generic;
using System.Linq;

namespace TalteRo.DependencyAnalysis.DirectionalPath
{
	/// <summary>
	/// To store results from the second part of calculation into first part, for formatting and logs.
	/// </summary>
	class DriversInfo
	{
		/// <summary>
		/// Lists start empty and are filled by the calculation, so readers never see null.
		/// </summary>
		internal List<DirectionalPathTask> drivingTasks = new List<DirectionalPathTask>();
		internal List<DirectionalPathDependency> drivingDependencies = new List<DirectionalPathDependency>();

		public DriversInfo()
		{

		}
	}
}
