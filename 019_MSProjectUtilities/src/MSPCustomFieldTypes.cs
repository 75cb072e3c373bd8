/*
 * Enterprise field data types, plus a flag value with No as 0 and Yes as 1.
 */
using CyraVik.Common.TextServices;

namespace MSProjectUtilities
{
  public enum EnterpriseFieldDataType
  {
    Text,
    Number,
    Flag,
    Date,
    Duration,
    Cost
  }

  public enum FlagValue
  {
    No,
    Yes
  }
}
