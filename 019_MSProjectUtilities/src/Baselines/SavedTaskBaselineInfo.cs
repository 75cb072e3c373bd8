/*
 * Holds a task's saved duration, deliverable dates, fixed cost and accrual on top of the shared
 * base values, together with the saved info of each of its assignments.
 */
using Microsoft.Office.Interop.MSProject;
using System.Collections.Generic;

namespace MSProjectUtilities.Baselines
{
  public class SavedTaskBaselineInfo : SavedBaselineInfoBase
  {
    /// <summary>
    /// Initialised at declaration, so a new instance starts with an empty list rather than null
    /// until the protected setter replaces it.
    /// </summary>
    private List<SavedAssignmentBaselineInfo> _savedAssignmentInfo = new List<SavedAssignmentBaselineInfo>();

    #region Properties
    public int SavedDurationMinutes { get; protected set; }
    public string SavedDeliverableStart { get; protected set; }
    public string SavedDeliverableFinish { get; protected set; }
    public double SavedFixedCost { get; protected set; }
    public PjAccrueAt SavedFixedCostAccrual { get; protected set; }
    public List<SavedAssignmentBaselineInfo> SavedAssignmentInfo { get { return _savedAssignmentInfo; } protected set { _savedAssignmentInfo = value; } }
    #endregion

    #region Constructors
    /// <summary>
    /// Leaves every task-level value at its default; because the setters are protected, only
    /// derived classes can assign them.
    /// </summary>
    public SavedTaskBaselineInfo()
    {
    }
    #endregion
  }
}
