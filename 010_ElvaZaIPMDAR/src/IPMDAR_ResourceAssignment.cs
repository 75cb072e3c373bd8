/*
 * Links a resource to a task by their string IDs and carries nullable dollar and hour figures for
 * budget at completion, estimate to complete and actuals, plus physical percent complete.
 */
namespace ElvaZa.IPMDAR
{
    public class IPMDAR_ResourceAssignment
    {
        public string ResourceID { get; set; }
        public string TaskID { get; set; }
        public double? Budget_AtCompletion_Dollars { get; set; }
        public double? Budget_AtCompletion_Hours { get; set; }
        public double? Estimate_ToComplete_Dollars { get; set; }
        public double? Estimate_ToComplete_Hours { get; set; }
        public double? Actual_ToDate_Dollars { get; set; }
        public double? Actual_ToDate_Hours { get; set; }
        public double? PhysicalPercentComplete { get; set; }
    }
}
