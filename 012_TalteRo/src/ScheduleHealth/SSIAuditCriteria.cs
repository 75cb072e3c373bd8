/*
 * Describes one condition of a user-defined audit: the task field to read, the rule to apply,
 * where the comparison value comes from and how the condition combines with its siblings.
 * EvaluateAuditRule applies the rule to two strings the caller has already fetched, so this class
 * never reads a task itself.
 */
using Microsoft.Office.Interop.MSProject;
using PjField = Microsoft.Office.Interop.MSProject.PjField;


namespace TalteRo.ScheduleHealth
{
    public class SSIAuditCriteria
    {
        /// <summary>
        /// And or Undefined puts the criterion in the all-must-pass group and Or puts it in the
        /// any-must-pass group, as SSIUserDefinedTaskAudit.Run combines them.
        /// </summary>
        public AuditOperator Operator { get; set; }
        public PjField ProjectField { get; set; }
        public AuditRule Rule { get; set; }
        public SSIAuditValue Value { get; set; }

        /// <summary>
        /// Text rules are case-sensitive. With an empty comparison value, BeginsWith, Contains and
        /// EndsWith pass and their negations fail. Any rule without a case here leaves the result
        /// false. currentValue must not be null.
        /// </summary>
        public bool EvaluateAuditRule(string currentValue, string comparisonValue)
        {
            bool result = false;

            switch(Rule)
            {
                case AuditRule.BeginsWith:
                    result = currentValue.StartsWith(comparisonValue);
                    break;
                case AuditRule.DoesNotBeginWith:
                    result = !currentValue.StartsWith(comparisonValue);
                    break;
                case AuditRule.Contains:
                    result = currentValue.Contains(comparisonValue);
                    break;
                case AuditRule.DoesNotContain:
                    result = !currentValue.Contains(comparisonValue);
                    break;
                // The roles are reversed: current "B" against comparison "ABC" passes.
                case AuditRule.IsContainedWithin:
                    result = comparisonValue.Contains(currentValue);
                    break;
                case AuditRule.EndsWith:
                    result = currentValue.EndsWith(comparisonValue);
                    break;
                case AuditRule.DoesNotEndWith:
                    result = !currentValue.EndsWith(comparisonValue);
                    break;
                case AuditRule.Equals:
                    result = currentValue.Equals(comparisonValue);
                    break;
                case AuditRule.DoesNotEqual:
                    result = !currentValue.Equals(comparisonValue);
                    break;
                case AuditRule.IsGreaterThan:
                    // Numbers are compared only when both strings parse as doubles in the current
                    // culture. "10" against "9" passes numerically, whereas culture-sensitive
                    // string ordering would put "10" before "9".
                    if(double.TryParse(currentValue, out double currVal) && double.TryParse(comparisonValue, out double compVal))
                    {
                        result = currVal > compVal;
                    }
                    else
                    {
                        // When either value is not numeric, both are ordered as strings with
                        // culture-sensitive CompareTo.
                        result = currentValue.CompareTo(comparisonValue) == 1;
                    }
                    break;
                case AuditRule.IsGreaterThanOrEqualTo:
                    if (double.TryParse(currentValue, out currVal) && double.TryParse(comparisonValue, out compVal))
                    {
                        result = currVal >= compVal;
                    }
                    else
                    {
                        result = currentValue.CompareTo(comparisonValue) == 0 || currentValue.CompareTo(comparisonValue) == 1;
                    }
                    break;
                case AuditRule.IsLessThan:
                    if (double.TryParse(currentValue, out currVal) && double.TryParse(comparisonValue, out compVal))
                    {
                        result = currVal < compVal;
                    }
                    else
                    {
                        result = currentValue.CompareTo(comparisonValue) == -1;
                    }
                    break;
                // IsNull passes when the value is blank, and IsNotNull when it is NOT blank.
                case AuditRule.IsNull:
                    result = string.IsNullOrWhiteSpace(currentValue);
                    break;
                case AuditRule.IsNotNull:
                    result = !string.IsNullOrWhiteSpace(currentValue);
                    break;
            }

            return result;
        }
    }
}
