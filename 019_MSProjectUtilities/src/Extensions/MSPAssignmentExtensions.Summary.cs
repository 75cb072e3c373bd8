using Microsoft.Office.Interop.MSProject;

namespace MSProjectUtilities.Extensions
{
  /// <summary>
  /// Extensions for both within and outside MSP helper classes
  /// </summary>
  public static partial class MSPAssignmentExtensions
  {
  }
}
