/*
 * Sorts a Microsoft Project assignment field into one of the program's coarse value categories
 * (Number, Percent, Work, Duration, Cost, Flag, Date or Text), so callers know how to read, format
 * or compare that field's value. The single method first passes the field through
 * GetCorrectedPjAssignmentField and then switches on the returned value, with stacked case labels
 * sharing one return per category. The resource type changes the answer only for the peak,
 * assignment-units and work-family fields, where a non-work resource gets a plain Text or Number
 * category instead. The method keeps no state, so calls can be made in any order and the same
 * inputs always give the same category.
 */
using MSProj = Microsoft.Office.Interop.MSProject;

namespace MSProjectUtilities.Utilities
{
    public static partial class MSPAssignmentUtilities
    {
        /// <summary>
        /// Takes the field and the resource type of the assignment's resource and returns its
        /// category with no side effects. rType is read only in three branches, so for most fields
        /// it can be any value. Worked example: (pjAssignmentWork, pjResourceTypeWork) gives Work,
        /// (pjAssignmentWork, pjResourceTypeMaterial) gives Number, and (pjAssignmentCost1, any
        /// type) gives Cost. A field matched by none of the labels below gets Text rather than an
        /// exception, so adding a category here means adding labels.
        /// </summary>
        public static PrimativeFieldDataType GetAssignmentFieldFieldDataType(MSProj.PjAssignmentField aField, MSProj.PjResourceTypes rType)
        {
            // The switch runs on the value returned here, not on the caller's value, so a field
            // this call replaces is classified under its replacement's case label. Reassigning the
            // parameter does not change the caller's variable, because the enum is passed by
            // value.
            aField = GetCorrectedPjAssignmentField(aField);

            // Each group of stacked labels shares the single return that follows it, and every
            // section ends in a return, so control never falls from one category into the next. C#
            // rejects duplicate constant labels, so each enum value can be listed in only one
            // group; moving a field means deleting its old label first.
            switch (aField)
            {
                // Identifiers, the index, the custom Number1 to Number20 fields and
                // EnterpriseNumber1 to EnterpriseNumber40 are all Number whatever the resource
                // type. Worked example: pjAssignmentNumber7 with a material resource still returns
                // Number, because rType is never checked in this branch.
                case MSProj.PjAssignmentField.pjAssignmentUniqueID:
                case MSProj.PjAssignmentField.pjAssignmentTaskUniqueID:
                case MSProj.PjAssignmentField.pjAssignmentResourceUniqueID:
                case MSProj.PjAssignmentField.pjAssignmentTaskID:
                case MSProj.PjAssignmentField.pjAssignmentResourceID:
                case MSProj.PjAssignmentField.pjAssignmentNumber1:
                case MSProj.PjAssignmentField.pjAssignmentNumber2:
                case MSProj.PjAssignmentField.pjAssignmentNumber3:
                case MSProj.PjAssignmentField.pjAssignmentNumber4:
                case MSProj.PjAssignmentField.pjAssignmentNumber5:
                case MSProj.PjAssignmentField.pjAssignmentNumber6:
                case MSProj.PjAssignmentField.pjAssignmentNumber7:
                case MSProj.PjAssignmentField.pjAssignmentNumber8:
                case MSProj.PjAssignmentField.pjAssignmentNumber9:
                case MSProj.PjAssignmentField.pjAssignmentNumber10:
                case MSProj.PjAssignmentField.pjAssignmentNumber11:
                case MSProj.PjAssignmentField.pjAssignmentNumber12:
                case MSProj.PjAssignmentField.pjAssignmentNumber13:
                case MSProj.PjAssignmentField.pjAssignmentNumber14:
                case MSProj.PjAssignmentField.pjAssignmentNumber15:
                case MSProj.PjAssignmentField.pjAssignmentNumber16:
                case MSProj.PjAssignmentField.pjAssignmentNumber17:
                case MSProj.PjAssignmentField.pjAssignmentNumber18:
                case MSProj.PjAssignmentField.pjAssignmentNumber19:
                case MSProj.PjAssignmentField.pjAssignmentNumber20:
                case MSProj.PjAssignmentField.pjAssignmentIndex:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber1:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber2:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber3:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber4:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber5:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber6:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber7:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber8:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber9:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber10:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber11:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber12:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber13:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber14:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber15:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber16:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber17:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber18:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber19:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber20:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber21:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber22:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber23:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber24:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber25:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber26:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber27:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber28:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber29:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber30:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber31:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber32:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber33:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber34:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber35:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber36:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber37:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber38:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber39:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseNumber40:
                    return PrimativeFieldDataType.Number;

                // Percent work complete is Percent for every resource type, unlike peak and
                // assignment units just below, which change with rType.
                case MSProj.PjAssignmentField.pjAssignmentPercentWorkComplete:
                    return PrimativeFieldDataType.Percent;

                // Peak is Percent only when rType equals pjResourceTypeWork; every other resource
                // type, including material and cost, falls to the else branch. Worked example:
                // (pjAssignmentPeak, pjResourceTypeMaterial) returns Text.
                case MSProj.PjAssignmentField.pjAssignmentPeak:
                    return rType == MSProj.PjResourceTypes.pjResourceTypeWork ? PrimativeFieldDataType.Percent : PrimativeFieldDataType.Text;

                // Assignment units follow the same test as peak but give Number rather than Text
                // when the resource is not a work resource. Worked example:
                // (pjAssignmentAssignmentUnits, pjResourceTypeWork) returns Percent, and with
                // pjResourceTypeMaterial it returns Number.
                case MSProj.PjAssignmentField.pjAssignmentAssignmentUnits:
                    return rType == MSProj.PjResourceTypes.pjResourceTypeWork ? PrimativeFieldDataType.Percent : PrimativeFieldDataType.Number;

                // Scheduled, actual, regular, remaining and overtime work start a switch section
                // that continues through the baseline and budget labels below. The blank line
                // after this group does not end the section, so all these labels share the single
                // conditional return.
                case MSProj.PjAssignmentField.pjAssignmentWork:
                case MSProj.PjAssignmentField.pjAssignmentOvertimeWork:
                case MSProj.PjAssignmentField.pjAssignmentActualWork:
                case MSProj.PjAssignmentField.pjAssignmentRegularWork:
                case MSProj.PjAssignmentField.pjAssignmentRemainingWork:
                case MSProj.PjAssignmentField.pjAssignmentActualOvertimeWork:
                case MSProj.PjAssignmentField.pjAssignmentRemainingOvertimeWork:

                // Baseline work, work variance, Baseline1 to Baseline10 work, the protected actual
                // work fields and the budget work family all belong to the same section as the
                // work fields above. They are therefore classified by the same resource-type test,
                // not given a category of their own.
                case MSProj.PjAssignmentField.pjAssignmentBaselineWork:
                case MSProj.PjAssignmentField.pjAssignmentWorkVariance:
                case MSProj.PjAssignmentField.pjAssignmentBaseline1Work:
                case MSProj.PjAssignmentField.pjAssignmentBaseline2Work:
                case MSProj.PjAssignmentField.pjAssignmentBaseline3Work:
                case MSProj.PjAssignmentField.pjAssignmentBaseline4Work:
                case MSProj.PjAssignmentField.pjAssignmentBaseline5Work:
                case MSProj.PjAssignmentField.pjAssignmentBaseline6Work:
                case MSProj.PjAssignmentField.pjAssignmentBaseline7Work:
                case MSProj.PjAssignmentField.pjAssignmentBaseline8Work:
                case MSProj.PjAssignmentField.pjAssignmentBaseline9Work:
                case MSProj.PjAssignmentField.pjAssignmentBaseline10Work:
                case MSProj.PjAssignmentField.pjAssignmentActualWorkProtected:
                case MSProj.PjAssignmentField.pjAssignmentActualOvtWorkProtected:
                case MSProj.PjAssignmentField.pjAssignmentBudgetWork:
                case MSProj.PjAssignmentField.pjAssignmentBaselineBudgetWork:
                case MSProj.PjAssignmentField.pjAssignmentBaseline1BudgetWork:
                case MSProj.PjAssignmentField.pjAssignmentBaseline2BudgetWork:
                case MSProj.PjAssignmentField.pjAssignmentBaseline3BudgetWork:
                case MSProj.PjAssignmentField.pjAssignmentBaseline4BudgetWork:
                case MSProj.PjAssignmentField.pjAssignmentBaseline5BudgetWork:
                case MSProj.PjAssignmentField.pjAssignmentBaseline6BudgetWork:
                case MSProj.PjAssignmentField.pjAssignmentBaseline7BudgetWork:
                case MSProj.PjAssignmentField.pjAssignmentBaseline8BudgetWork:
                case MSProj.PjAssignmentField.pjAssignmentBaseline9BudgetWork:
                case MSProj.PjAssignmentField.pjAssignmentBaseline10BudgetWork:
                // A work resource gives Work; any other resource type gives Number. Worked
                // example: (pjAssignmentBaseline3BudgetWork, pjResourceTypeWork) returns Work,
                // while (pjAssignmentBaseline3BudgetWork, pjResourceTypeCost) returns Number.
                // Every label from the actual work group down to Baseline10BudgetWork reaches this
                // one return, so changing it changes all of them together.
                return rType == MSProj.PjResourceTypes.pjResourceTypeWork ? PrimativeFieldDataType.Work : PrimativeFieldDataType.Number;

                
                // Delay, leveling delay, Duration1 to Duration10, EnterpriseDuration1 to
                // EnterpriseDuration10, and the start and finish variances are Duration for every
                // resource type. The two variance fields are grouped here, so a caller gets
                // Duration for them and not Date, even though their names refer to start and
                // finish.
                case MSProj.PjAssignmentField.pjAssignmentDelay:
                case MSProj.PjAssignmentField.pjAssignmentDuration1:
                case MSProj.PjAssignmentField.pjAssignmentDuration2:
                case MSProj.PjAssignmentField.pjAssignmentDuration3:
                case MSProj.PjAssignmentField.pjAssignmentLevelingDelay:
                case MSProj.PjAssignmentField.pjAssignmentDuration4:
                case MSProj.PjAssignmentField.pjAssignmentDuration5:
                case MSProj.PjAssignmentField.pjAssignmentDuration6:
                case MSProj.PjAssignmentField.pjAssignmentDuration7:
                case MSProj.PjAssignmentField.pjAssignmentDuration8:
                case MSProj.PjAssignmentField.pjAssignmentDuration9:
                case MSProj.PjAssignmentField.pjAssignmentDuration10:
                case MSProj.PjAssignmentField.pjAssignmentStartVariance:
                case MSProj.PjAssignmentField.pjAssignmentFinishVariance:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDuration1:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDuration2:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDuration3:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDuration4:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDuration5:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDuration6:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDuration7:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDuration8:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDuration9:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDuration10:
                return PrimativeFieldDataType.Duration;

                // Every cost-valued field is Cost whatever the resource type: scheduled, actual,
                // remaining and overtime cost, baseline and Baseline1 to Baseline10 cost, the
                // earned-value fields listed here (BCWS, BCWP, ACWP, SV, CV, VAC and cost
                // variance), Cost1 to Cost10, EnterpriseCost1 to EnterpriseCost10 and the budget
                // cost family. Unlike the work fields, budget cost does not depend on rType.
                case MSProj.PjAssignmentField.pjAssignmentCost:
                case MSProj.PjAssignmentField.pjAssignmentOvertimeCost:
                case MSProj.PjAssignmentField.pjAssignmentActualCost:
                case MSProj.PjAssignmentField.pjAssignmentRemainingCost:
                case MSProj.PjAssignmentField.pjAssignmentActualOvertimeCost:
                case MSProj.PjAssignmentField.pjAssignmentRemainingOvertimeCost:
                case MSProj.PjAssignmentField.pjAssignmentBaselineCost:
                case MSProj.PjAssignmentField.pjAssignmentBCWS:
                case MSProj.PjAssignmentField.pjAssignmentBCWP:
                case MSProj.PjAssignmentField.pjAssignmentACWP:
                case MSProj.PjAssignmentField.pjAssignmentSV:
                case MSProj.PjAssignmentField.pjAssignmentCostVariance:
                case MSProj.PjAssignmentField.pjAssignmentCost1:
                case MSProj.PjAssignmentField.pjAssignmentCost2:
                case MSProj.PjAssignmentField.pjAssignmentCost3:
                case MSProj.PjAssignmentField.pjAssignmentCost4:
                case MSProj.PjAssignmentField.pjAssignmentCost5:
                case MSProj.PjAssignmentField.pjAssignmentCost6:
                case MSProj.PjAssignmentField.pjAssignmentCost7:
                case MSProj.PjAssignmentField.pjAssignmentCost8:
                case MSProj.PjAssignmentField.pjAssignmentCost9:
                case MSProj.PjAssignmentField.pjAssignmentCost10:
                case MSProj.PjAssignmentField.pjAssignmentCV:
                case MSProj.PjAssignmentField.pjAssignmentVAC:
                case MSProj.PjAssignmentField.pjAssignmentBaseline1Cost:
                case MSProj.PjAssignmentField.pjAssignmentBaseline2Cost:
                case MSProj.PjAssignmentField.pjAssignmentBaseline3Cost:
                case MSProj.PjAssignmentField.pjAssignmentBaseline4Cost:
                case MSProj.PjAssignmentField.pjAssignmentBaseline5Cost:
                case MSProj.PjAssignmentField.pjAssignmentBaseline6Cost:
                case MSProj.PjAssignmentField.pjAssignmentBaseline7Cost:
                case MSProj.PjAssignmentField.pjAssignmentBaseline8Cost:
                case MSProj.PjAssignmentField.pjAssignmentBaseline9Cost:
                case MSProj.PjAssignmentField.pjAssignmentBaseline10Cost:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseCost1:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseCost2:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseCost3:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseCost4:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseCost5:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseCost6:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseCost7:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseCost8:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseCost9:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseCost10:
                case MSProj.PjAssignmentField.pjAssignmentBudgetCost:
                case MSProj.PjAssignmentField.pjAssignmentBaselineBudgetCost:
                case MSProj.PjAssignmentField.pjAssignmentBaseline1BudgetCost:
                case MSProj.PjAssignmentField.pjAssignmentBaseline2BudgetCost:
                case MSProj.PjAssignmentField.pjAssignmentBaseline3BudgetCost:
                case MSProj.PjAssignmentField.pjAssignmentBaseline4BudgetCost:
                case MSProj.PjAssignmentField.pjAssignmentBaseline5BudgetCost:
                case MSProj.PjAssignmentField.pjAssignmentBaseline6BudgetCost:
                case MSProj.PjAssignmentField.pjAssignmentBaseline7BudgetCost:
                case MSProj.PjAssignmentField.pjAssignmentBaseline8BudgetCost:
                case MSProj.PjAssignmentField.pjAssignmentBaseline9BudgetCost:
                case MSProj.PjAssignmentField.pjAssignmentBaseline10BudgetCost:
                    return PrimativeFieldDataType.Cost;

                // Yes/no fields are Flag: the confirmation and pending status fields, linked
                // fields, overallocated, fixed material assignment, Flag1 to Flag20 and
                // EnterpriseFlag1 to EnterpriseFlag20. Flag10 is listed before Flag1, and that
                // order has no effect because a switch matches by value, not by position.
                case MSProj.PjAssignmentField.pjAssignmentConfirmed:
                case MSProj.PjAssignmentField.pjAssignmentResponsePending:
                case MSProj.PjAssignmentField.pjAssignmentUpdateNeeded:
                case MSProj.PjAssignmentField.pjAssignmentTeamStatusPending:
                case MSProj.PjAssignmentField.pjAssignmentFlag10:
                case MSProj.PjAssignmentField.pjAssignmentFlag1:
                case MSProj.PjAssignmentField.pjAssignmentFlag2:
                case MSProj.PjAssignmentField.pjAssignmentFlag3:
                case MSProj.PjAssignmentField.pjAssignmentFlag4:
                case MSProj.PjAssignmentField.pjAssignmentFlag5:
                case MSProj.PjAssignmentField.pjAssignmentFlag6:
                case MSProj.PjAssignmentField.pjAssignmentFlag7:
                case MSProj.PjAssignmentField.pjAssignmentFlag8:
                case MSProj.PjAssignmentField.pjAssignmentFlag9:
                case MSProj.PjAssignmentField.pjAssignmentLinkedFields:
                case MSProj.PjAssignmentField.pjAssignmentOverallocated:
                case MSProj.PjAssignmentField.pjAssignmentFlag11:
                case MSProj.PjAssignmentField.pjAssignmentFlag12:
                case MSProj.PjAssignmentField.pjAssignmentFlag13:
                case MSProj.PjAssignmentField.pjAssignmentFlag14:
                case MSProj.PjAssignmentField.pjAssignmentFlag15:
                case MSProj.PjAssignmentField.pjAssignmentFlag16:
                case MSProj.PjAssignmentField.pjAssignmentFlag17:
                case MSProj.PjAssignmentField.pjAssignmentFlag18:
                case MSProj.PjAssignmentField.pjAssignmentFlag19:
                case MSProj.PjAssignmentField.pjAssignmentFlag20:
                case MSProj.PjAssignmentField.pjAssignmentFixedMaterialAssignment:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseFlag1:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseFlag2:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseFlag3:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseFlag4:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseFlag5:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseFlag6:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseFlag7:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseFlag8:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseFlag9:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseFlag10:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseFlag11:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseFlag12:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseFlag13:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseFlag14:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseFlag15:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseFlag16:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseFlag17:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseFlag18:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseFlag19:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseFlag20:
                    return PrimativeFieldDataType.Flag;

                // Date-valued fields are Date: scheduled, actual and baseline start and finish,
                // Start1 to Start10, Finish1 to Finish10, Date1 to Date10, Baseline1 to Baseline10
                // start and finish, EnterpriseDate1 to EnterpriseDate30, and the created date.
                // Custom numbered fields are spread across non-adjacent labels, so search the
                // whole group before adding one to avoid a duplicate-label compile error.
                case MSProj.PjAssignmentField.pjAssignmentStart:
                case MSProj.PjAssignmentField.pjAssignmentFinish:
                case MSProj.PjAssignmentField.pjAssignmentActualStart:
                case MSProj.PjAssignmentField.pjAssignmentActualFinish:
                case MSProj.PjAssignmentField.pjAssignmentStart1:
                case MSProj.PjAssignmentField.pjAssignmentStart2:
                case MSProj.PjAssignmentField.pjAssignmentStart3:
                case MSProj.PjAssignmentField.pjAssignmentStart4:
                case MSProj.PjAssignmentField.pjAssignmentStart5:
                case MSProj.PjAssignmentField.pjAssignmentFinish1:
                case MSProj.PjAssignmentField.pjAssignmentFinish2:
                case MSProj.PjAssignmentField.pjAssignmentFinish3:
                case MSProj.PjAssignmentField.pjAssignmentFinish4:
                case MSProj.PjAssignmentField.pjAssignmentFinish5:
                case MSProj.PjAssignmentField.pjAssignmentBaselineStart:
                case MSProj.PjAssignmentField.pjAssignmentBaselineFinish:
                case MSProj.PjAssignmentField.pjAssignmentDate1:
                case MSProj.PjAssignmentField.pjAssignmentDate2:
                case MSProj.PjAssignmentField.pjAssignmentDate3:
                case MSProj.PjAssignmentField.pjAssignmentDate4:
                case MSProj.PjAssignmentField.pjAssignmentDate5:
                case MSProj.PjAssignmentField.pjAssignmentDate6:
                case MSProj.PjAssignmentField.pjAssignmentDate7:
                case MSProj.PjAssignmentField.pjAssignmentDate8:
                case MSProj.PjAssignmentField.pjAssignmentDate9:
                case MSProj.PjAssignmentField.pjAssignmentDate10:
                case MSProj.PjAssignmentField.pjAssignmentFinish6:
                case MSProj.PjAssignmentField.pjAssignmentFinish7:
                case MSProj.PjAssignmentField.pjAssignmentFinish8:
                case MSProj.PjAssignmentField.pjAssignmentFinish9:
                case MSProj.PjAssignmentField.pjAssignmentFinish10:
                case MSProj.PjAssignmentField.pjAssignmentStart6:
                case MSProj.PjAssignmentField.pjAssignmentStart7:
                case MSProj.PjAssignmentField.pjAssignmentStart8:
                case MSProj.PjAssignmentField.pjAssignmentStart9:
                case MSProj.PjAssignmentField.pjAssignmentStart10:
                case MSProj.PjAssignmentField.pjAssignmentBaseline1Start:
                case MSProj.PjAssignmentField.pjAssignmentBaseline1Finish:
                case MSProj.PjAssignmentField.pjAssignmentBaseline2Start:
                case MSProj.PjAssignmentField.pjAssignmentBaseline2Finish:
                case MSProj.PjAssignmentField.pjAssignmentBaseline3Start:
                case MSProj.PjAssignmentField.pjAssignmentBaseline3Finish:
                case MSProj.PjAssignmentField.pjAssignmentBaseline4Start:
                case MSProj.PjAssignmentField.pjAssignmentBaseline4Finish:
                case MSProj.PjAssignmentField.pjAssignmentBaseline5Start:
                case MSProj.PjAssignmentField.pjAssignmentBaseline5Finish:
                case MSProj.PjAssignmentField.pjAssignmentBaseline6Start:
                case MSProj.PjAssignmentField.pjAssignmentBaseline6Finish:
                case MSProj.PjAssignmentField.pjAssignmentBaseline7Start:
                case MSProj.PjAssignmentField.pjAssignmentBaseline7Finish:
                case MSProj.PjAssignmentField.pjAssignmentBaseline8Start:
                case MSProj.PjAssignmentField.pjAssignmentBaseline8Finish:
                case MSProj.PjAssignmentField.pjAssignmentBaseline9Start:
                case MSProj.PjAssignmentField.pjAssignmentBaseline9Finish:
                case MSProj.PjAssignmentField.pjAssignmentBaseline10Start:
                case MSProj.PjAssignmentField.pjAssignmentBaseline10Finish:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDate1:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDate2:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDate3:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDate4:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDate5:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDate6:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDate7:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDate8:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDate9:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDate10:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDate11:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDate12:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDate13:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDate14:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDate15:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDate16:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDate17:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDate18:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDate19:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDate20:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDate21:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDate22:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDate23:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDate24:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDate25:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDate26:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDate27:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDate28:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDate29:
                case MSProj.PjAssignmentField.pjAssignmentEnterpriseDate30:
                case MSProj.PjAssignmentField.pjAssignmentCreated:
                    return PrimativeFieldDataType.Date;

                //Everything else is a string;
                case MSProj.PjAssignmentField.pjAssignmentTaskOutlineNumber:
                // The task outline number label and the default share this section, so it and any
                // field not listed above, after the correction call, return Text. A new field that
                // needs another category will silently come back as Text until a label for it is
                // added to the right group above.
                default:
                    return PrimativeFieldDataType.Text;
            }
        }
    }
}
