/*
 * Decides whether a Microsoft Project assignment field is a baseline field. The one method first
 * passes the field through GetCorrectedPjAssignmentField and then tests the returned value against
 * a fixed list of baseline enum members. It reads no shared state and needs no call order, so
 * callers can use it on any field value before treating that field as baseline data.
 */
using Microsoft.Office.Interop.MSProject;

namespace MSProjectUtilities.Utilities
{
    public static partial class MSPAssignmentUtilities
    {
        #region Universal Methods
        /// <summary>
        /// Returns true for 66 enum members: Work, Cost, Start and Finish for each of the 11
        /// baseline sets, plus BudgetWork and BudgetCost for each of them. Any other field returns
        /// false, including one the listed cases leave out.
        /// </summary>
        public static bool IsAssignmentFieldBaseline(PjAssignmentField aField)
        {
            // The parameter is overwritten, so the switch sees only the corrected value and never
            // the caller's raw value. A field counts as baseline only if its corrected form
            // appears in the list below.
            aField = GetCorrectedPjAssignmentField(aField);
            // The case labels stack and fall through to one shared return. Adding a member is just
            // one more case line above the return.
            switch (aField)
            {
                // The plain baseline comes first, then baselines 1 through 10. Each set
                // contributes Work, Cost, Start and Finish, so these rows hold 11 sets times 4
                // fields, or 44 cases.
                case PjAssignmentField.pjAssignmentBaselineWork:
                case PjAssignmentField.pjAssignmentBaselineCost:
                case PjAssignmentField.pjAssignmentBaselineStart:
                case PjAssignmentField.pjAssignmentBaselineFinish:
                case PjAssignmentField.pjAssignmentBaseline1Work:
                case PjAssignmentField.pjAssignmentBaseline1Cost:
                case PjAssignmentField.pjAssignmentBaseline1Start:
                case PjAssignmentField.pjAssignmentBaseline1Finish:
                case PjAssignmentField.pjAssignmentBaseline2Work:
                case PjAssignmentField.pjAssignmentBaseline2Cost:
                case PjAssignmentField.pjAssignmentBaseline2Start:
                case PjAssignmentField.pjAssignmentBaseline2Finish:
                case PjAssignmentField.pjAssignmentBaseline3Work:
                case PjAssignmentField.pjAssignmentBaseline3Cost:
                case PjAssignmentField.pjAssignmentBaseline3Start:
                case PjAssignmentField.pjAssignmentBaseline3Finish:
                case PjAssignmentField.pjAssignmentBaseline4Work:
                case PjAssignmentField.pjAssignmentBaseline4Cost:
                case PjAssignmentField.pjAssignmentBaseline4Start:
                case PjAssignmentField.pjAssignmentBaseline4Finish:
                case PjAssignmentField.pjAssignmentBaseline5Work:
                case PjAssignmentField.pjAssignmentBaseline5Cost:
                case PjAssignmentField.pjAssignmentBaseline5Start:
                case PjAssignmentField.pjAssignmentBaseline5Finish:
                case PjAssignmentField.pjAssignmentBaseline6Work:
                case PjAssignmentField.pjAssignmentBaseline6Cost:
                case PjAssignmentField.pjAssignmentBaseline6Start:
                case PjAssignmentField.pjAssignmentBaseline6Finish:
                case PjAssignmentField.pjAssignmentBaseline7Work:
                case PjAssignmentField.pjAssignmentBaseline7Cost:
                case PjAssignmentField.pjAssignmentBaseline7Start:
                case PjAssignmentField.pjAssignmentBaseline7Finish:
                case PjAssignmentField.pjAssignmentBaseline8Work:
                case PjAssignmentField.pjAssignmentBaseline8Cost:
                case PjAssignmentField.pjAssignmentBaseline8Start:
                case PjAssignmentField.pjAssignmentBaseline8Finish:
                case PjAssignmentField.pjAssignmentBaseline9Work:
                case PjAssignmentField.pjAssignmentBaseline9Cost:
                case PjAssignmentField.pjAssignmentBaseline9Start:
                case PjAssignmentField.pjAssignmentBaseline9Finish:
                case PjAssignmentField.pjAssignmentBaseline10Work:
                case PjAssignmentField.pjAssignmentBaseline10Cost:
                case PjAssignmentField.pjAssignmentBaseline10Start:
                case PjAssignmentField.pjAssignmentBaseline10Finish:
                // Budget fields follow the same order of sets, plain baseline first and then 1 to
                // 10, but each set has only BudgetWork and BudgetCost, giving 22 more cases.
                case PjAssignmentField.pjAssignmentBaselineBudgetWork:
                case PjAssignmentField.pjAssignmentBaselineBudgetCost:
                case PjAssignmentField.pjAssignmentBaseline1BudgetWork:
                case PjAssignmentField.pjAssignmentBaseline1BudgetCost:
                case PjAssignmentField.pjAssignmentBaseline2BudgetWork:
                case PjAssignmentField.pjAssignmentBaseline2BudgetCost:
                case PjAssignmentField.pjAssignmentBaseline3BudgetWork:
                case PjAssignmentField.pjAssignmentBaseline3BudgetCost:
                case PjAssignmentField.pjAssignmentBaseline4BudgetWork:
                case PjAssignmentField.pjAssignmentBaseline4BudgetCost:
                case PjAssignmentField.pjAssignmentBaseline5BudgetWork:
                case PjAssignmentField.pjAssignmentBaseline5BudgetCost:
                case PjAssignmentField.pjAssignmentBaseline6BudgetWork:
                case PjAssignmentField.pjAssignmentBaseline6BudgetCost:
                case PjAssignmentField.pjAssignmentBaseline7BudgetWork:
                case PjAssignmentField.pjAssignmentBaseline7BudgetCost:
                case PjAssignmentField.pjAssignmentBaseline8BudgetWork:
                case PjAssignmentField.pjAssignmentBaseline8BudgetCost:
                case PjAssignmentField.pjAssignmentBaseline9BudgetWork:
                case PjAssignmentField.pjAssignmentBaseline9BudgetCost:
                case PjAssignmentField.pjAssignmentBaseline10BudgetWork:
                case PjAssignmentField.pjAssignmentBaseline10BudgetCost:
                    // Reached by any of the 66 listed members after correction.
                    return true;
                // Any value not listed falls here, including values outside the named enum
                // members, since C# enums accept any underlying integer.
                default:
                    return false;
            }
        }
        #endregion Universal Methods
    }
}
