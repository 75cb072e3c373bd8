/*
 * Converts an EvaluationCondition into its comparison operator text; for example,
 * IsGreaterThanOrEqualTo gives ">=".
 */
namespace TalteRo.ScheduleHealth
{
    public class ScheduleHealthEnums
    {
        public static string ConvertConditionToSymbol(EvaluationCondition condition)
        {
            switch(condition)
            {
                case EvaluationCondition.Equals:
                    return "=";
                case EvaluationCondition.DoesNotEqual:
                    return "<>";
                case EvaluationCondition.IsGreaterThan:
                    return ">";
                case EvaluationCondition.IsGreaterThanOrEqualTo:
                    return ">=";
                case EvaluationCondition.IsLessThan:
                    return "<";
                case EvaluationCondition.IsLessThanOrEqualTo:
                    return "<=";
                // Any condition not listed, including values outside these six, gives an empty
                // string instead of throwing.
                default:
                    return string.Empty;
            }
        }
    }
}
