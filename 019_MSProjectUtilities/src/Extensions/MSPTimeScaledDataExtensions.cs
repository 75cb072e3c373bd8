using Microsoft.Office.Interop.MSProject;
using System.Collections.Generic;
using System.Linq;
using System.Windows;

namespace MSProjectUtilities.Extensions
{
  /// <summary>
  /// Extensions for both within and outside MSP helper classes
  /// </summary>
  public static class MSPTimeScaledDataExtensions
  {
    /// <summary>
    /// Converts the values to a native array for easier processing
    /// </summary>
    /// <param name="tsvs"></param>
    /// <returns></returns>
    public static TimeScaleValue[] ToArray(this TimeScaleValues tsvs)
    {
      // Null entries from the COM collection are dropped, so the array can be shorter than the
      // collection and is empty when every entry is null.
      List<TimeScaleValue> vals = new List<TimeScaleValue>();
      foreach (TimeScaleValue v in tsvs)
      {
        if(v != null)
          vals.Add(v);
      }
      return vals.ToArray();
    }
    /// <summary>
    /// Gets the string value of this particular time scaled value; returns the
    /// value as zero if an error occurs
    /// </summary>
    /// <param name="tsv"></param>
    /// <returns></returns>
    public static string ValueString(this TimeScaleValue tsv)
    {
      // An empty or unreadable period value throws through interop, so any failure is reported as
      // "0" rather than surfacing.
      try
      {
        return tsv.Value.ToString();
      }
      catch { return 0.ToString(); }
    }
  }
}
