using Microsoft.Office.Interop.MSProject;
using System;

namespace MSProjectUtilities.Baselines
{
  /// <summary>
  /// A helper class to transmit informaton when Baselines are saved or Re-saved.
  /// This saves interop calls for each value that would require manipulation.
  /// </summary>
  public abstract class SavedBaselineInfoBase
  {
    #region Properties
    /// <summary>
    /// Values are set only by derived classes, so a snapshot cannot be changed by its consumers.
    /// </summary>
    public double SavedCost { get; protected set; }
    public DateTime SavedFinish { get; protected set; }
    public DateTime SavedStart { get; protected set; }
    /// <summary>
    /// Work is held in minutes, the unit the interop work values use.
    /// </summary>
    public double SavedWorkMinutes { get; protected set; }
    #endregion

    #region Constructors
    /// <summary>
    /// Only derived types can be created; the base holds no values of its own.
    /// </summary>
    protected SavedBaselineInfoBase()
    { }
    #endregion
  }
}
