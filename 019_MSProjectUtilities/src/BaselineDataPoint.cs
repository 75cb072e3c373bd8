/*
 * Names the individual baseline values, from dates, work and cost to fixed-cost accrual; members
 * take implicit values 0 to 13.
 */
namespace MSProjectUtilities
{
  public enum BaselineDataPoint
  {
    Start,
    Finish,
    Duration,
    Work,
    Cost,
    BudgetWork,
    BudgetCost,
    DeliverableStart,
    DeliverableFinish,
    EstimatedStart,
    EstimatedFinish,
    EstimatedDuration,
    FixedCost,
    FixedCostAccrual
  }
}
