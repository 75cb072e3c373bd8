/*
 * Accrual choices with explicit values 1 to 3, each carrying display text for the description type
 * converter.
 */
using CyraVik.Common.TextServices;
using System.ComponentModel;

namespace MSProjectUtilities
{
  [TypeConverter(typeof(EnumDescriptionTypeConverter))]
  public enum MSPAccrueAt
  {
    [Description("Start")]
    Start = 1,
    [Description("End")]
    End = 2,
    [Description("Prorated")]
    Protated = 3
  }
}
