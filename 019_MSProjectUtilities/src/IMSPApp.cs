using Microsoft.Office.Interop.MSProject;
using System;

namespace MSProjectUtilities
{
  /// <summary>
  /// Disposing should release the hold on the attached application.
  /// </summary>
  public interface IMSPApp : IDisposable
  {
    #region Properties
    /// <summary>
    /// The MSP Application attached to this object (should be the running instance)
    /// </summary>
    Application Application { get; }
    #endregion
  }
}
