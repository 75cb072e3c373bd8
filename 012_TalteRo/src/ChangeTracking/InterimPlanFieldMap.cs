/*
 * Holds four Project field IDs: a start and finish pair to copy from and a pair to copy to.
 */
using MSProjectUtilities;
using PJ = Microsoft.Office.Interop.MSProject;

namespace TalteRo.ChangeTracking
{
	internal class InterimPlanFieldMap
	{
		public PJ.PjField FromStartField { get; set; }
		public PJ.PjField FromFinishField { get; set; }
		public PJ.PjField ToStartField { get; set; }
		public PJ.PjField ToFinishField { get; set; }
	}
}
