/*
 * Classifies a Project assignment field into one of eight PrimativeFieldDataType kinds (Number,
 * Percent, Work, Duration, Cost, Flag, Date or Text), so callers can handle a field by its kind
 * instead of by its name. The one public method first passes the field through
 * GetCorrectedPjAssignmentField, another static member of the same class, and then looks the
 * returned value up in a single switch. In that switch the stacked case labels form one group per
 * kind, and each group ends in its own return. Any value that matches no label falls to default
 * and comes back as Text. No state is kept between calls, so the method can be called in any order
 * and as often as needed.
 */
using Microsoft.Office.Interop.MSProject;

namespace MSProjectUtilities.Utilities
{
    public static partial class MSPAssignmentUtilities
    {
        /// <summary>
        /// Always returns one of the eight kinds and never falls off the end of the switch, because
        /// every section ends in a return and a default section exists. The caller's variable is
        /// never changed: PjAssignmentField is an enum passed by value, so the reassignment below
        /// only touches the local copy.
        /// </summary>
        public static PrimativeFieldDataType GetAssignmentFieldFieldDataType(PjAssignmentField aField)
        {
            // The switch classifies the value this call returns, not the one passed in, so this
            // step must stay ahead of the switch. If the call hands back a different field, the
            // group of that returned field decides the kind. Example: whatever value comes back,
            // if it is pjAssignmentPeak, the switch returns Percent no matter what the caller
            // supplied.
            aField = GetCorrectedPjAssignmentField(aField);

            // Every label is an enum constant and C# requires all labels in one switch to be
            // distinct, so order never changes the outcome: a value matches at most one label and
            // the section holding it returns. A field can therefore sit in only one group. Listing
            // the same field twice, or two enum names that share one underlying value, is a
            // compile error rather than a silent override.
            switch (aField)
            {
                // Number group. Record identifiers such as unique IDs and plain IDs come back as
                // Number here, next to the custom number fields. Example: pjAssignmentTaskID
                // matches here and the method returns Number.
                case PjAssignmentField.pjAssignmentUniqueID:
                case PjAssignmentField.pjAssignmentTaskUniqueID:
                case PjAssignmentField.pjAssignmentResourceUniqueID:
                case PjAssignmentField.pjAssignmentTaskID:
                case PjAssignmentField.pjAssignmentResourceID:
                // Assignment units are placed with the numbers, not in the Percent group further
                // down, so they come back as Number.
                case PjAssignmentField.pjAssignmentAssignmentUnits:
                // Number1 through Number20 each take one label, in order. A field left off this
                // run would not be reported as Number; it would reach default and come back as
                // Text.
                case PjAssignmentField.pjAssignmentNumber1:
                case PjAssignmentField.pjAssignmentNumber2:
                case PjAssignmentField.pjAssignmentNumber3:
                case PjAssignmentField.pjAssignmentNumber4:
                case PjAssignmentField.pjAssignmentNumber5:
                case PjAssignmentField.pjAssignmentNumber6:
                case PjAssignmentField.pjAssignmentNumber7:
                case PjAssignmentField.pjAssignmentNumber8:
                case PjAssignmentField.pjAssignmentNumber9:
                case PjAssignmentField.pjAssignmentNumber10:
                case PjAssignmentField.pjAssignmentNumber11:
                case PjAssignmentField.pjAssignmentNumber12:
                case PjAssignmentField.pjAssignmentNumber13:
                case PjAssignmentField.pjAssignmentNumber14:
                case PjAssignmentField.pjAssignmentNumber15:
                case PjAssignmentField.pjAssignmentNumber16:
                case PjAssignmentField.pjAssignmentNumber17:
                case PjAssignmentField.pjAssignmentNumber18:
                case PjAssignmentField.pjAssignmentNumber19:
                case PjAssignmentField.pjAssignmentNumber20:
                // Index shares the Number kind with the custom number fields, so any conversion
                // chosen for Number also applies to it.
                case PjAssignmentField.pjAssignmentIndex:
                // Enterprise number fields 1 through 40 share the same Number return as the local
                // custom number fields above.
                case PjAssignmentField.pjAssignmentEnterpriseNumber1:
                case PjAssignmentField.pjAssignmentEnterpriseNumber2:
                case PjAssignmentField.pjAssignmentEnterpriseNumber3:
                case PjAssignmentField.pjAssignmentEnterpriseNumber4:
                case PjAssignmentField.pjAssignmentEnterpriseNumber5:
                case PjAssignmentField.pjAssignmentEnterpriseNumber6:
                case PjAssignmentField.pjAssignmentEnterpriseNumber7:
                case PjAssignmentField.pjAssignmentEnterpriseNumber8:
                case PjAssignmentField.pjAssignmentEnterpriseNumber9:
                case PjAssignmentField.pjAssignmentEnterpriseNumber10:
                case PjAssignmentField.pjAssignmentEnterpriseNumber11:
                case PjAssignmentField.pjAssignmentEnterpriseNumber12:
                case PjAssignmentField.pjAssignmentEnterpriseNumber13:
                case PjAssignmentField.pjAssignmentEnterpriseNumber14:
                case PjAssignmentField.pjAssignmentEnterpriseNumber15:
                case PjAssignmentField.pjAssignmentEnterpriseNumber16:
                case PjAssignmentField.pjAssignmentEnterpriseNumber17:
                case PjAssignmentField.pjAssignmentEnterpriseNumber18:
                case PjAssignmentField.pjAssignmentEnterpriseNumber19:
                case PjAssignmentField.pjAssignmentEnterpriseNumber20:
                case PjAssignmentField.pjAssignmentEnterpriseNumber21:
                case PjAssignmentField.pjAssignmentEnterpriseNumber22:
                case PjAssignmentField.pjAssignmentEnterpriseNumber23:
                case PjAssignmentField.pjAssignmentEnterpriseNumber24:
                case PjAssignmentField.pjAssignmentEnterpriseNumber25:
                case PjAssignmentField.pjAssignmentEnterpriseNumber26:
                case PjAssignmentField.pjAssignmentEnterpriseNumber27:
                case PjAssignmentField.pjAssignmentEnterpriseNumber28:
                case PjAssignmentField.pjAssignmentEnterpriseNumber29:
                case PjAssignmentField.pjAssignmentEnterpriseNumber30:
                case PjAssignmentField.pjAssignmentEnterpriseNumber31:
                case PjAssignmentField.pjAssignmentEnterpriseNumber32:
                case PjAssignmentField.pjAssignmentEnterpriseNumber33:
                case PjAssignmentField.pjAssignmentEnterpriseNumber34:
                case PjAssignmentField.pjAssignmentEnterpriseNumber35:
                case PjAssignmentField.pjAssignmentEnterpriseNumber36:
                case PjAssignmentField.pjAssignmentEnterpriseNumber37:
                case PjAssignmentField.pjAssignmentEnterpriseNumber38:
                case PjAssignmentField.pjAssignmentEnterpriseNumber39:
                case PjAssignmentField.pjAssignmentEnterpriseNumber40:
                    // This single return serves every label from the top of the switch down to
                    // here, because labels with no statements between them form one section in C#.
                    return PrimativeFieldDataType.Number;

                // Percent has only these two labels. Example: pjAssignmentPercentWorkComplete
                // matches here and returns Percent, while assignment units, as noted above, return
                // Number.
                case PjAssignmentField.pjAssignmentPeak:
                case PjAssignmentField.pjAssignmentPercentWorkComplete:
                    return PrimativeFieldDataType.Percent;

                // Work group: scheduled, actual, remaining, overtime, baseline and budget work
                // amounts. The baseline and budget pairs are split by their suffix.
                // pjAssignmentBaseline3BudgetWork returns Work here, while
                // pjAssignmentBaseline3BudgetCost returns Cost in the group below.
                case PjAssignmentField.pjAssignmentWork:
                case PjAssignmentField.pjAssignmentOvertimeWork:
                case PjAssignmentField.pjAssignmentActualWork:
                case PjAssignmentField.pjAssignmentRegularWork:
                case PjAssignmentField.pjAssignmentRemainingWork:
                case PjAssignmentField.pjAssignmentActualOvertimeWork:
                case PjAssignmentField.pjAssignmentRemainingOvertimeWork:
                case PjAssignmentField.pjAssignmentBaselineWork:
                // The work variance goes with Work, the kind of its base field. In the same way,
                // start and finish variances go to Duration and the cost variance goes to Cost.
                case PjAssignmentField.pjAssignmentWorkVariance:
                case PjAssignmentField.pjAssignmentBaseline1Work:
                case PjAssignmentField.pjAssignmentBaseline2Work:
                case PjAssignmentField.pjAssignmentBaseline3Work:
                case PjAssignmentField.pjAssignmentBaseline4Work:
                case PjAssignmentField.pjAssignmentBaseline5Work:
                case PjAssignmentField.pjAssignmentBaseline6Work:
                case PjAssignmentField.pjAssignmentBaseline7Work:
                case PjAssignmentField.pjAssignmentBaseline8Work:
                case PjAssignmentField.pjAssignmentBaseline9Work:
                case PjAssignmentField.pjAssignmentBaseline10Work:
                // The protected actual work and actual overtime work fields are reported as Work,
                // the same as the unprotected actual work fields above.
                case PjAssignmentField.pjAssignmentActualWorkProtected:
                case PjAssignmentField.pjAssignmentActualOvtWorkProtected:
                // Budget work and the baseline budget work fields, general and 1 through 10, also
                // return Work.
                case PjAssignmentField.pjAssignmentBudgetWork:
                case PjAssignmentField.pjAssignmentBaselineBudgetWork:
                case PjAssignmentField.pjAssignmentBaseline1BudgetWork:
                case PjAssignmentField.pjAssignmentBaseline2BudgetWork:
                case PjAssignmentField.pjAssignmentBaseline3BudgetWork:
                case PjAssignmentField.pjAssignmentBaseline4BudgetWork:
                case PjAssignmentField.pjAssignmentBaseline5BudgetWork:
                case PjAssignmentField.pjAssignmentBaseline6BudgetWork:
                case PjAssignmentField.pjAssignmentBaseline7BudgetWork:
                case PjAssignmentField.pjAssignmentBaseline8BudgetWork:
                case PjAssignmentField.pjAssignmentBaseline9BudgetWork:
                case PjAssignmentField.pjAssignmentBaseline10BudgetWork:
                    // Shared return for every work label from pjAssignmentWork down to here.
                    return PrimativeFieldDataType.Work;

                // Duration group: delays, custom durations 1 through 10, start and finish
                // variances, and enterprise durations 1 through 10.
                case PjAssignmentField.pjAssignmentDelay:
                case PjAssignmentField.pjAssignmentDuration1:
                case PjAssignmentField.pjAssignmentDuration2:
                case PjAssignmentField.pjAssignmentDuration3:
                // The leveling delay sits between Duration3 and Duration4. Because labels are
                // matched by value, where it appears has no effect on the result.
                case PjAssignmentField.pjAssignmentLevelingDelay:
                case PjAssignmentField.pjAssignmentDuration4:
                case PjAssignmentField.pjAssignmentDuration5:
                case PjAssignmentField.pjAssignmentDuration6:
                case PjAssignmentField.pjAssignmentDuration7:
                case PjAssignmentField.pjAssignmentDuration8:
                case PjAssignmentField.pjAssignmentDuration9:
                case PjAssignmentField.pjAssignmentDuration10:
                // Start and finish variances come back as Duration, even though the start and
                // finish fields they pair with come back as Date in the group further down.
                case PjAssignmentField.pjAssignmentStartVariance:
                case PjAssignmentField.pjAssignmentFinishVariance:
                case PjAssignmentField.pjAssignmentEnterpriseDuration1:
                case PjAssignmentField.pjAssignmentEnterpriseDuration2:
                case PjAssignmentField.pjAssignmentEnterpriseDuration3:
                case PjAssignmentField.pjAssignmentEnterpriseDuration4:
                case PjAssignmentField.pjAssignmentEnterpriseDuration5:
                case PjAssignmentField.pjAssignmentEnterpriseDuration6:
                case PjAssignmentField.pjAssignmentEnterpriseDuration7:
                case PjAssignmentField.pjAssignmentEnterpriseDuration8:
                case PjAssignmentField.pjAssignmentEnterpriseDuration9:
                case PjAssignmentField.pjAssignmentEnterpriseDuration10:
                    // Shared return for every duration label in the section above.
                    return PrimativeFieldDataType.Duration;

                // Cost group: scheduled, overtime, actual, remaining and baseline costs,
                // abbreviated cost fields, custom costs 1 through 10, enterprise costs, and budget
                // costs.
                case PjAssignmentField.pjAssignmentCost:
                case PjAssignmentField.pjAssignmentOvertimeCost:
                case PjAssignmentField.pjAssignmentActualCost:
                case PjAssignmentField.pjAssignmentRemainingCost:
                case PjAssignmentField.pjAssignmentActualOvertimeCost:
                case PjAssignmentField.pjAssignmentRemainingOvertimeCost:
                case PjAssignmentField.pjAssignmentBaselineCost:
                // The abbreviated fields BCWS, BCWP, ACWP and SV here, together with CV and VAC a
                // few lines below, return Cost exactly like the fields spelled out in full.
                case PjAssignmentField.pjAssignmentBCWS:
                case PjAssignmentField.pjAssignmentBCWP:
                case PjAssignmentField.pjAssignmentACWP:
                case PjAssignmentField.pjAssignmentSV:
                case PjAssignmentField.pjAssignmentCostVariance:
                case PjAssignmentField.pjAssignmentCost1:
                case PjAssignmentField.pjAssignmentCost2:
                case PjAssignmentField.pjAssignmentCost3:
                case PjAssignmentField.pjAssignmentCost4:
                case PjAssignmentField.pjAssignmentCost5:
                case PjAssignmentField.pjAssignmentCost6:
                case PjAssignmentField.pjAssignmentCost7:
                case PjAssignmentField.pjAssignmentCost8:
                case PjAssignmentField.pjAssignmentCost9:
                case PjAssignmentField.pjAssignmentCost10:
                // CV and VAC come after the custom cost run. Their place in the list does not
                // matter, since matching is by value.
                case PjAssignmentField.pjAssignmentCV:
                case PjAssignmentField.pjAssignmentVAC:
                // Baseline1Cost through Baseline10Cost, which are the numbered counterparts of
                // pjAssignmentBaselineCost above.
                case PjAssignmentField.pjAssignmentBaseline1Cost:
                case PjAssignmentField.pjAssignmentBaseline2Cost:
                case PjAssignmentField.pjAssignmentBaseline3Cost:
                case PjAssignmentField.pjAssignmentBaseline4Cost:
                case PjAssignmentField.pjAssignmentBaseline5Cost:
                case PjAssignmentField.pjAssignmentBaseline6Cost:
                case PjAssignmentField.pjAssignmentBaseline7Cost:
                case PjAssignmentField.pjAssignmentBaseline8Cost:
                case PjAssignmentField.pjAssignmentBaseline9Cost:
                case PjAssignmentField.pjAssignmentBaseline10Cost:
                // Enterprise cost fields 1 through 10 share this Cost return.
                case PjAssignmentField.pjAssignmentEnterpriseCost1:
                case PjAssignmentField.pjAssignmentEnterpriseCost2:
                case PjAssignmentField.pjAssignmentEnterpriseCost3:
                case PjAssignmentField.pjAssignmentEnterpriseCost4:
                case PjAssignmentField.pjAssignmentEnterpriseCost5:
                case PjAssignmentField.pjAssignmentEnterpriseCost6:
                case PjAssignmentField.pjAssignmentEnterpriseCost7:
                case PjAssignmentField.pjAssignmentEnterpriseCost8:
                case PjAssignmentField.pjAssignmentEnterpriseCost9:
                case PjAssignmentField.pjAssignmentEnterpriseCost10:
                // Budget cost and the baseline budget cost fields, general and 1 through 10, are
                // the Cost half of the budget work pairs in the Work group.
                case PjAssignmentField.pjAssignmentBudgetCost:
                case PjAssignmentField.pjAssignmentBaselineBudgetCost:
                case PjAssignmentField.pjAssignmentBaseline1BudgetCost:
                case PjAssignmentField.pjAssignmentBaseline2BudgetCost:
                case PjAssignmentField.pjAssignmentBaseline3BudgetCost:
                case PjAssignmentField.pjAssignmentBaseline4BudgetCost:
                case PjAssignmentField.pjAssignmentBaseline5BudgetCost:
                case PjAssignmentField.pjAssignmentBaseline6BudgetCost:
                case PjAssignmentField.pjAssignmentBaseline7BudgetCost:
                case PjAssignmentField.pjAssignmentBaseline8BudgetCost:
                case PjAssignmentField.pjAssignmentBaseline9BudgetCost:
                case PjAssignmentField.pjAssignmentBaseline10BudgetCost:
                    // Shared return for every cost label in the section above.
                    return PrimativeFieldDataType.Cost;

                // Flag group. These four status fields come back as Flag, the same kind as the
                // numbered custom flags that follow.
                case PjAssignmentField.pjAssignmentConfirmed:
                case PjAssignmentField.pjAssignmentResponsePending:
                case PjAssignmentField.pjAssignmentUpdateNeeded:
                case PjAssignmentField.pjAssignmentTeamStatusPending:
                // Flag10 is listed ahead of Flag1. Order has no effect on which value is returned,
                // so the run can be reordered freely as long as no label is duplicated.
                case PjAssignmentField.pjAssignmentFlag10:
                case PjAssignmentField.pjAssignmentFlag1:
                case PjAssignmentField.pjAssignmentFlag2:
                case PjAssignmentField.pjAssignmentFlag3:
                case PjAssignmentField.pjAssignmentFlag4:
                case PjAssignmentField.pjAssignmentFlag5:
                case PjAssignmentField.pjAssignmentFlag6:
                case PjAssignmentField.pjAssignmentFlag7:
                case PjAssignmentField.pjAssignmentFlag8:
                case PjAssignmentField.pjAssignmentFlag9:
                // The linked-fields and overallocated indicators are also classed as Flag, in
                // between the custom flag runs.
                case PjAssignmentField.pjAssignmentLinkedFields:
                case PjAssignmentField.pjAssignmentOverallocated:
                case PjAssignmentField.pjAssignmentFlag11:
                case PjAssignmentField.pjAssignmentFlag12:
                case PjAssignmentField.pjAssignmentFlag13:
                case PjAssignmentField.pjAssignmentFlag14:
                case PjAssignmentField.pjAssignmentFlag15:
                case PjAssignmentField.pjAssignmentFlag16:
                case PjAssignmentField.pjAssignmentFlag17:
                case PjAssignmentField.pjAssignmentFlag18:
                case PjAssignmentField.pjAssignmentFlag19:
                case PjAssignmentField.pjAssignmentFlag20:
                // The fixed material assignment field returns Flag.
                case PjAssignmentField.pjAssignmentFixedMaterialAssignment:
                // Enterprise flags 1 through 20 join the same Flag section.
                case PjAssignmentField.pjAssignmentEnterpriseFlag1:
                case PjAssignmentField.pjAssignmentEnterpriseFlag2:
                case PjAssignmentField.pjAssignmentEnterpriseFlag3:
                case PjAssignmentField.pjAssignmentEnterpriseFlag4:
                case PjAssignmentField.pjAssignmentEnterpriseFlag5:
                case PjAssignmentField.pjAssignmentEnterpriseFlag6:
                case PjAssignmentField.pjAssignmentEnterpriseFlag7:
                case PjAssignmentField.pjAssignmentEnterpriseFlag8:
                case PjAssignmentField.pjAssignmentEnterpriseFlag9:
                case PjAssignmentField.pjAssignmentEnterpriseFlag10:
                case PjAssignmentField.pjAssignmentEnterpriseFlag11:
                case PjAssignmentField.pjAssignmentEnterpriseFlag12:
                case PjAssignmentField.pjAssignmentEnterpriseFlag13:
                case PjAssignmentField.pjAssignmentEnterpriseFlag14:
                case PjAssignmentField.pjAssignmentEnterpriseFlag15:
                case PjAssignmentField.pjAssignmentEnterpriseFlag16:
                case PjAssignmentField.pjAssignmentEnterpriseFlag17:
                case PjAssignmentField.pjAssignmentEnterpriseFlag18:
                case PjAssignmentField.pjAssignmentEnterpriseFlag19:
                case PjAssignmentField.pjAssignmentEnterpriseFlag20:
                    // Shared return for every flag label from pjAssignmentConfirmed down to here.
                    return PrimativeFieldDataType.Flag;

                // Date group: scheduled and actual start and finish, custom starts, finishes and
                // dates, baseline starts and finishes, enterprise dates, and the creation field.
                // Example: pjAssignmentActualFinish returns Date, while pjAssignmentFinishVariance
                // above returns Duration.
                case PjAssignmentField.pjAssignmentStart:
                case PjAssignmentField.pjAssignmentFinish:
                case PjAssignmentField.pjAssignmentActualStart:
                case PjAssignmentField.pjAssignmentActualFinish:
                case PjAssignmentField.pjAssignmentStart1:
                case PjAssignmentField.pjAssignmentStart2:
                case PjAssignmentField.pjAssignmentStart3:
                case PjAssignmentField.pjAssignmentStart4:
                case PjAssignmentField.pjAssignmentStart5:
                case PjAssignmentField.pjAssignmentFinish1:
                case PjAssignmentField.pjAssignmentFinish2:
                case PjAssignmentField.pjAssignmentFinish3:
                case PjAssignmentField.pjAssignmentFinish4:
                case PjAssignmentField.pjAssignmentFinish5:
                // The general baseline start and finish, which are separate from the numbered
                // baseline pairs further down.
                case PjAssignmentField.pjAssignmentBaselineStart:
                case PjAssignmentField.pjAssignmentBaselineFinish:
                // Date1 through Date10 sit between the two halves of the custom start and finish
                // runs.
                case PjAssignmentField.pjAssignmentDate1:
                case PjAssignmentField.pjAssignmentDate2:
                case PjAssignmentField.pjAssignmentDate3:
                case PjAssignmentField.pjAssignmentDate4:
                case PjAssignmentField.pjAssignmentDate5:
                case PjAssignmentField.pjAssignmentDate6:
                case PjAssignmentField.pjAssignmentDate7:
                case PjAssignmentField.pjAssignmentDate8:
                case PjAssignmentField.pjAssignmentDate9:
                case PjAssignmentField.pjAssignmentDate10:
                // Finish6 to Finish10 and Start6 to Start10 follow the custom dates rather than
                // Start5 and Finish5. They still return Date, since placement does not matter.
                case PjAssignmentField.pjAssignmentFinish6:
                case PjAssignmentField.pjAssignmentFinish7:
                case PjAssignmentField.pjAssignmentFinish8:
                case PjAssignmentField.pjAssignmentFinish9:
                case PjAssignmentField.pjAssignmentFinish10:
                case PjAssignmentField.pjAssignmentStart6:
                case PjAssignmentField.pjAssignmentStart7:
                case PjAssignmentField.pjAssignmentStart8:
                case PjAssignmentField.pjAssignmentStart9:
                case PjAssignmentField.pjAssignmentStart10:
                // Baseline1 through Baseline10 each contribute a start and a finish, giving twenty
                // labels that run in pairs.
                case PjAssignmentField.pjAssignmentBaseline1Start:
                case PjAssignmentField.pjAssignmentBaseline1Finish:
                case PjAssignmentField.pjAssignmentBaseline2Start:
                case PjAssignmentField.pjAssignmentBaseline2Finish:
                case PjAssignmentField.pjAssignmentBaseline3Start:
                case PjAssignmentField.pjAssignmentBaseline3Finish:
                case PjAssignmentField.pjAssignmentBaseline4Start:
                case PjAssignmentField.pjAssignmentBaseline4Finish:
                case PjAssignmentField.pjAssignmentBaseline5Start:
                case PjAssignmentField.pjAssignmentBaseline5Finish:
                case PjAssignmentField.pjAssignmentBaseline6Start:
                case PjAssignmentField.pjAssignmentBaseline6Finish:
                case PjAssignmentField.pjAssignmentBaseline7Start:
                case PjAssignmentField.pjAssignmentBaseline7Finish:
                case PjAssignmentField.pjAssignmentBaseline8Start:
                case PjAssignmentField.pjAssignmentBaseline8Finish:
                case PjAssignmentField.pjAssignmentBaseline9Start:
                case PjAssignmentField.pjAssignmentBaseline9Finish:
                case PjAssignmentField.pjAssignmentBaseline10Start:
                case PjAssignmentField.pjAssignmentBaseline10Finish:
                // Enterprise dates 1 through 30 share the Date return.
                case PjAssignmentField.pjAssignmentEnterpriseDate1:
                case PjAssignmentField.pjAssignmentEnterpriseDate2:
                case PjAssignmentField.pjAssignmentEnterpriseDate3:
                case PjAssignmentField.pjAssignmentEnterpriseDate4:
                case PjAssignmentField.pjAssignmentEnterpriseDate5:
                case PjAssignmentField.pjAssignmentEnterpriseDate6:
                case PjAssignmentField.pjAssignmentEnterpriseDate7:
                case PjAssignmentField.pjAssignmentEnterpriseDate8:
                case PjAssignmentField.pjAssignmentEnterpriseDate9:
                case PjAssignmentField.pjAssignmentEnterpriseDate10:
                case PjAssignmentField.pjAssignmentEnterpriseDate11:
                case PjAssignmentField.pjAssignmentEnterpriseDate12:
                case PjAssignmentField.pjAssignmentEnterpriseDate13:
                case PjAssignmentField.pjAssignmentEnterpriseDate14:
                case PjAssignmentField.pjAssignmentEnterpriseDate15:
                case PjAssignmentField.pjAssignmentEnterpriseDate16:
                case PjAssignmentField.pjAssignmentEnterpriseDate17:
                case PjAssignmentField.pjAssignmentEnterpriseDate18:
                case PjAssignmentField.pjAssignmentEnterpriseDate19:
                case PjAssignmentField.pjAssignmentEnterpriseDate20:
                case PjAssignmentField.pjAssignmentEnterpriseDate21:
                case PjAssignmentField.pjAssignmentEnterpriseDate22:
                case PjAssignmentField.pjAssignmentEnterpriseDate23:
                case PjAssignmentField.pjAssignmentEnterpriseDate24:
                case PjAssignmentField.pjAssignmentEnterpriseDate25:
                case PjAssignmentField.pjAssignmentEnterpriseDate26:
                case PjAssignmentField.pjAssignmentEnterpriseDate27:
                case PjAssignmentField.pjAssignmentEnterpriseDate28:
                case PjAssignmentField.pjAssignmentEnterpriseDate29:
                case PjAssignmentField.pjAssignmentEnterpriseDate30:
                // The creation field is classed as Date along with the schedule dates.
                case PjAssignmentField.pjAssignmentCreated:
                    // Shared return for every date label in the section above.
                    return PrimativeFieldDataType.Date;

                // Text group. Every label here returns the same value that default returns, so
                // deleting one of these lines does not change any result. To move a field into
                // another kind, its label must also be deleted here, or the switch will not
                // compile because of the duplicate.
                case PjAssignmentField.pjAssignmentTaskName:
                case PjAssignmentField.pjAssignmentResourceName:
                // The work contour, project, notes and cost rate table fields return Text.
                case PjAssignmentField.pjAssignmentWorkContour:
                case PjAssignmentField.pjAssignmentProject:
                case PjAssignmentField.pjAssignmentNotes:
                case PjAssignmentField.pjAssignmentCostRateTable:
                case PjAssignmentField.pjAssignmentText1:
                case PjAssignmentField.pjAssignmentText2:
                case PjAssignmentField.pjAssignmentText3:
                case PjAssignmentField.pjAssignmentText4:
                case PjAssignmentField.pjAssignmentText5:
                case PjAssignmentField.pjAssignmentText6:
                case PjAssignmentField.pjAssignmentText7:
                case PjAssignmentField.pjAssignmentText8:
                case PjAssignmentField.pjAssignmentText9:
                case PjAssignmentField.pjAssignmentText10:
                case PjAssignmentField.pjAssignmentTaskSummaryName:
                // The hyperlink fields, and the screen tip a little further down, all return Text.
                case PjAssignmentField.pjAssignmentHyperlink:
                case PjAssignmentField.pjAssignmentHyperlinkAddress:
                case PjAssignmentField.pjAssignmentHyperlinkSubAddress:
                case PjAssignmentField.pjAssignmentHyperlinkHREF:
                case PjAssignmentField.pjAssignmentText11:
                case PjAssignmentField.pjAssignmentText13:
                case PjAssignmentField.pjAssignmentText14:
                case PjAssignmentField.pjAssignmentText15:
                case PjAssignmentField.pjAssignmentText16:
                case PjAssignmentField.pjAssignmentText17:
                case PjAssignmentField.pjAssignmentText18:
                case PjAssignmentField.pjAssignmentText19:
                case PjAssignmentField.pjAssignmentText20:
                case PjAssignmentField.pjAssignmentText21:
                case PjAssignmentField.pjAssignmentText22:
                case PjAssignmentField.pjAssignmentText23:
                case PjAssignmentField.pjAssignmentText24:
                case PjAssignmentField.pjAssignmentText25:
                case PjAssignmentField.pjAssignmentText26:
                case PjAssignmentField.pjAssignmentText27:
                case PjAssignmentField.pjAssignmentText28:
                case PjAssignmentField.pjAssignmentText29:
                case PjAssignmentField.pjAssignmentText30:
                // The resource type is reported as Text, not as Number or Flag.
                case PjAssignmentField.pjAssignmentResourceType:
                case PjAssignmentField.pjAssignmentHyperlinkScreenTip:
                // The WBS is classed as Text, next to the task outline number that follows.
                case PjAssignmentField.pjAssignmentWBS:
                // The task outline number is a dotted string such as 1.2.3, like WBS, not a number.
                case PjAssignmentField.pjAssignmentTaskOutlineNumber:
                // Enterprise text fields, listed here from 1 through 40, return Text.
                case PjAssignmentField.pjAssignmentEnterpriseText1:
                case PjAssignmentField.pjAssignmentEnterpriseText3:
                case PjAssignmentField.pjAssignmentEnterpriseText4:
                case PjAssignmentField.pjAssignmentEnterpriseText5:
                case PjAssignmentField.pjAssignmentEnterpriseText6:
                case PjAssignmentField.pjAssignmentEnterpriseText7:
                case PjAssignmentField.pjAssignmentEnterpriseText8:
                case PjAssignmentField.pjAssignmentEnterpriseText9:
                case PjAssignmentField.pjAssignmentEnterpriseText10:
                case PjAssignmentField.pjAssignmentEnterpriseText11:
                case PjAssignmentField.pjAssignmentEnterpriseText12:
                case PjAssignmentField.pjAssignmentEnterpriseText13:
                case PjAssignmentField.pjAssignmentEnterpriseText14:
                case PjAssignmentField.pjAssignmentEnterpriseText15:
                case PjAssignmentField.pjAssignmentEnterpriseText16:
                case PjAssignmentField.pjAssignmentEnterpriseText17:
                case PjAssignmentField.pjAssignmentEnterpriseText18:
                case PjAssignmentField.pjAssignmentEnterpriseText19:
                case PjAssignmentField.pjAssignmentEnterpriseText20:
                case PjAssignmentField.pjAssignmentEnterpriseText21:
                case PjAssignmentField.pjAssignmentEnterpriseText22:
                case PjAssignmentField.pjAssignmentEnterpriseText23:
                case PjAssignmentField.pjAssignmentEnterpriseText24:
                case PjAssignmentField.pjAssignmentEnterpriseText25:
                case PjAssignmentField.pjAssignmentEnterpriseText26:
                case PjAssignmentField.pjAssignmentEnterpriseText27:
                case PjAssignmentField.pjAssignmentEnterpriseText28:
                case PjAssignmentField.pjAssignmentEnterpriseText29:
                case PjAssignmentField.pjAssignmentEnterpriseText30:
                case PjAssignmentField.pjAssignmentEnterpriseText31:
                case PjAssignmentField.pjAssignmentEnterpriseText32:
                case PjAssignmentField.pjAssignmentEnterpriseText33:
                case PjAssignmentField.pjAssignmentEnterpriseText34:
                case PjAssignmentField.pjAssignmentEnterpriseText35:
                case PjAssignmentField.pjAssignmentEnterpriseText36:
                case PjAssignmentField.pjAssignmentEnterpriseText37:
                case PjAssignmentField.pjAssignmentEnterpriseText38:
                case PjAssignmentField.pjAssignmentEnterpriseText39:
                case PjAssignmentField.pjAssignmentEnterpriseText40:
                // Enterprise resource outline codes 1 through 29 are reported as Text.
                case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode1:
                case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode2:
                case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode3:
                case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode4:
                case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode5:
                case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode6:
                case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode7:
                case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode8:
                case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode9:
                case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode10:
                case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode11:
                case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode12:
                case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode13:
                case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode14:
                case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode15:
                case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode16:
                case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode17:
                case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode18:
                case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode19:
                case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode20:
                case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode21:
                case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode22:
                case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode23:
                case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode24:
                case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode25:
                case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode26:
                case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode27:
                case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode28:
                case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode29:
                // The RBS, the resource request type and the enterprise team member fields return
                // Text.
                case PjAssignmentField.pjAssignmentEnterpriseResourceRBS:
                case PjAssignmentField.pjAssignmentResourceRequestType:
                case PjAssignmentField.pjAssignmentEnterpriseTeamMember:
                // Enterprise resource multi-value fields 20 through 29 return Text.
                case PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue20:
                case PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue21:
                case PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue22:
                case PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue23:
                case PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue24:
                case PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue25:
                case PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue26:
                case PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue27:
                case PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue28:
                case PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue29:
                // The task and resource GUID fields come back as Text rather than as Number, so
                // callers receive them in text form.
                case PjAssignmentField.pjAssignmentTaskGuid:
                case PjAssignmentField.pjAssignmentResourceGuid:
                // The summary and owner fields end the explicit list. Like the rest of this
                // section, they share the default's return.
                case PjAssignmentField.pjAssignmentSummary:
                case PjAssignmentField.pjAssignmentOwner:
                // Default shares this section with the labels above. Any value that no label
                // matches still gets a result and does not throw, including an enum field named in
                // no group and an integer cast to PjAssignmentField that has no name. A newly
                // added field is therefore reported as Text until it is given a label in one of
                // the other groups.
                default:
                    // Shared return for the Text labels and for every unmatched value.
                    return PrimativeFieldDataType.Text;
            }
        }
    }
}
