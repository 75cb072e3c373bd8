/*
 * Holds a set of Project field constants that belong to one baseline. It groups the start, finish,
 * duration, work and cost fields with their deliverable, estimated, budget and fixed-cost
 * counterparts. Each property keeps the default PjField value until it is set.
 */
namespace TalteRo.ChangeTracking
{
    using Microsoft.Office.Interop.MSProject;

    internal class BaselineFieldMap
    {
        public PjField StartField { get; set; }
        public PjField DeliverableStartField { get; set; }
        public PjField EstimatedStartField { get; set; }
        public PjField FinishField { get; set; }
        public PjField DeliverableFinishField { get; set; }
        public PjField EstimatedFinishField { get; set; }
        public PjField DurationField { get; set; }
        public PjField EstimatedDurationField { get; set; }
        public PjField WorkField { get; set; }
        public PjField BudgetWorkField { get; set; }
        public PjField CostField { get; set; }
        public PjField BudgetCostField { get; set; }
        public PjField FixedCostField { get; set; }
        public PjField FixedCostAccrualField { get; set; }
    }
}
