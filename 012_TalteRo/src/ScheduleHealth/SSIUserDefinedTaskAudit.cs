/*
 * Tests one task against a user-built list of criteria and records the pass or fail outcome in the
 * audit's shared Result. Run first turns every criterion into an outcome in a criterion-to-outcome
 * map. Each criterion reads the task's field and a comparison value taken from either another
 * field or a fixed string. Run then combines the outcomes by operator.
 */
using Microsoft.Office.Interop.MSProject;
using MSProjectUtilities;
using MSProjectUtilities.MultiProject;
using TalteRo.ScheduleHealth.General;
using System.Collections.Generic;
using System.Linq;
using Task = Microsoft.Office.Interop.MSProject.Task;

namespace TalteRo.ScheduleHealth
{
    public class SSIUserDefinedTaskAudit : TaskScheduleAudit, ISSIUserDefinedAudit
    {
        public List<SSIAuditCriteria> AuditCriteria { get; set; } = new List<SSIAuditCriteria>();

        public SSIUserDefinedTaskAudit() : base()
        {
            AuditType = AuditType.UserDefined;
            // Result is created once here, so every Run call on this instance feeds the same
            // result object.
            Result = AdvancedScheduleAuditResult.FromAudit(this);
        }

        /// <summary>
        /// This method will evaluate the item evaluating it against all the audit criteria defined by the user
        /// </summary>
        /// <param name="t"></param>
        public override AuditedItemResult Run(Task t)
        {
            // A null task or an empty criteria list returns null and leaves Result untouched.
            if (t != null && AuditCriteria.Any())
            {
                var result = new AuditedItemResult();
                var passedCriteria = GetPassedCriteriaDictionary(t);
                var andCriteria = passedCriteria.Where(pc => pc.Key.Operator == AuditOperator.And || pc.Key.Operator == AuditOperator.Undefined);
                var orCriteria = passedCriteria.Where(pc => pc.Key.Operator == AuditOperator.Or);

                // Any Or criterion switches the whole test to any-of-Or and ignores And and
                // Undefined outcomes, so A(And, fails) with B(Or, passes) passes. Without Or
                // criteria every remaining outcome must pass, and All over an empty set is true.
                if (orCriteria.Any())
                {
                    result.Passed = orCriteria.Any(pc => pc.Value);
                }
                else
                {
                    result.Passed = andCriteria.All(pc => pc.Value);
                }

                if (!result.Passed)
                {
                    // With no multi-project helper, the failed row carries the task's own
                    // UniqueID.
                    result.FailedItem = FailedItemModel.FromMSPTask(t, (IMSPIntegratedProjectHelper)null);
                }

                Result.Update(result);

                return result;
            }

            return null;
        }

        /// <summary>
        /// Keys are the criterion objects, so the same instance listed twice in AuditCriteria makes
        /// Dictionary.Add throw. A field missing from the active project reads as an empty string,
        /// which IsNull then passes.
        /// </summary>
        private Dictionary<SSIAuditCriteria, bool> GetPassedCriteriaDictionary(Task t)
        {
            var dictionary = new Dictionary<SSIAuditCriteria, bool>();
            var app = t.GetApplication();

            foreach (var criteria in AuditCriteria)
            {
                var currentValue = string.Empty;

                if (MSPFieldHelper.DoesFieldExistInActiveProject(app, criteria.ProjectField))
                {
                    currentValue = t.GetField(criteria.ProjectField);
                }

                var comparisonValue = GetComparisonValue(t, criteria);
                var result = criteria.EvaluateAuditRule(currentValue, comparisonValue);
                
                dictionary.Add(criteria, result);
            }

            return dictionary;
        }

        /// <summary>
        /// IsNotNull needs no comparison value, so it never reads Value; every other rule requires
        /// Value to be set. A missing source field, or a Value rule other than the two handled,
        /// yields an empty string.
        /// </summary>
        private string GetComparisonValue(Task t, SSIAuditCriteria criteria)
        {
            var returnString = string.Empty;

            if (criteria.Rule == AuditRule.IsNotNull)
            {
                returnString = "";
            }
            else if (criteria.Value.Rule == BRASATECAuditValueRule.UseProjectField)
            {
                if (MSPFieldHelper.DoesFieldExistInActiveProject(t.GetApplication(), criteria.Value.ProjectField))
                {
                    returnString = t.GetField(criteria.Value.ProjectField);
                }
            }
            else if (criteria.Value.Rule == BRASATECAuditValueRule.UseStringValues)
            {
                returnString = criteria.Value.StringValue;
            }

            return returnString;
        }

        /// <summary>
        /// This method will create a user defined audit from a collection of audit criteria
        /// </summary>
        /// <param name="auditCriteria"></param>
        /// <returns></returns>
        public static ISSIUserDefinedAudit CreateUserDefinedAudit(IEnumerable<SSIAuditCriteria> auditCriteria)
        {
            // ToList copies the sequence, so later changes to the source don't reach the audit; a
            // null sequence throws.
            var audit = new SSIUserDefinedTaskAudit()
            {
                AuditCriteria = auditCriteria.ToList()
            };

            return audit;
        }
    }
}
