/*
 * Copies one assignment's resource ID and name, plus its start, finish, work and cost, into plain
 * properties when constructed, so later reads need no further calls on the assignment.
 */
using Microsoft.Office.Interop.MSProject;

namespace MSProjectUtilities.Baselines
{
  public class SavedAssignmentBaselineInfo : SavedBaselineInfoBase
  {
    public int ResourceUID { get; private set; }
    public string ResourceName { get; private set; }

    public SavedAssignmentBaselineInfo(Assignment a) : base()
    {
      ResourceUID = a.ResourceUniqueID;
      ResourceName = a.ResourceName;

      SavedStart = a.Start;
      SavedFinish = a.Finish;
      SavedWorkMinutes = a.Work;
      SavedCost = a.Cost;
    }


  }
}
