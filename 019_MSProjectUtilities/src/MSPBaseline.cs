/*
 * Baseline indexes: the main baseline is 0, and Baseline1 through Baseline10 equal their own
 * number.
 */
namespace MSProjectUtilities
{
  public enum MSPBaseline
  {
    Baseline = 0,
    Baseline1 = 1,
    Baseline2 = 2,
    Baseline3 = 3,
    Baseline4 = 4,
    Baseline5 = 5,
    Baseline6 = 6,
    Baseline7 = 7,
    Baseline8 = 8,
    Baseline9 = 9,
    Baseline10 = 10
  }
}
