/*
 * Translates a Project assignment field identifier into the PjField identifier for the matching
 * task or resource field, so code that works on assignments can address the related field. The
 * single public method first passes its input through GetCorrectedPjAssignmentField. It then
 * matches the corrected value against a long switch. When no case matches, it returns that value
 * unchanged but cast to PjField. A few private constants supply field values written as raw
 * numbers instead of named enum members, and they act in the switch like any other case label. The
 * only members this part of the class declares besides the method are compile-time constants.
 */
using Microsoft.Office.Interop.MSProject;

namespace MSProjectUtilities.Utilities
{
   public static partial class MSPAssignmentUtilities
   {
      /// <summary>
      /// Result returned for pjAssignmentOwner, typed as PjField by casting a raw number rather
      /// than taken from a named member. Being const, it is fixed at compile time. Because the
      /// class is partial, this private name is visible in every other part of
      /// MSPAssignmentUtilities, so another part declaring the same name would fail to compile.
      /// </summary>
      private const PjField TaskOwnerField = (PjField)188744850;

      /// <summary>
      /// Ten assignment field values given as raw numbers and cast to PjAssignmentField. They run
      /// in steps of one from Code1 to Code10, that is 255869008 through 255869017. They must stay
      /// const, because C# accepts only constant expressions as case labels and a readonly field
      /// would not compile there. C# also rejects two case labels with the same value, so none of
      /// these may equal a PjAssignmentField member already listed in the switch below.
      /// </summary>
      private const PjAssignmentField AssignmentEnterpriseTaskOutlineCode1 = (PjAssignmentField)255869008;
      private const PjAssignmentField AssignmentEnterpriseTaskOutlineCode2 = (PjAssignmentField)255869009;
      private const PjAssignmentField AssignmentEnterpriseTaskOutlineCode3 = (PjAssignmentField)255869010;
      private const PjAssignmentField AssignmentEnterpriseTaskOutlineCode4 = (PjAssignmentField)255869011;
      private const PjAssignmentField AssignmentEnterpriseTaskOutlineCode5 = (PjAssignmentField)255869012;
      private const PjAssignmentField AssignmentEnterpriseTaskOutlineCode6 = (PjAssignmentField)255869013;
      private const PjAssignmentField AssignmentEnterpriseTaskOutlineCode7 = (PjAssignmentField)255869014;
      private const PjAssignmentField AssignmentEnterpriseTaskOutlineCode8 = (PjAssignmentField)255869015;
      private const PjAssignmentField AssignmentEnterpriseTaskOutlineCode9 = (PjAssignmentField)255869016;
      /// <summary>
      /// Each constant is matched near the end of the switch and returns the task outline code with
      /// the same index, so Code10 yields pjTaskOutlineCode10. Adding an eleventh would need both a
      /// new constant and a new case.
      /// </summary>
      private const PjAssignmentField AssignmentEnterpriseTaskOutlineCode10 = (PjAssignmentField)255869017;

      /// <summary>
      /// Maps one assignment field to a PjField. The result is either a fixed counterpart picked by
      /// the switch or, for values the switch does not list, the corrected input reinterpreted as
      /// PjField with the same numeric value. Neither the switch nor the final cast rejects an
      /// unknown value, since a C# enum cast accepts any integer of the underlying type.
      /// </summary>
      public static PjField PjAssignmentFieldToPjField(PjAssignmentField aField)
      {
         // The parameter is overwritten, so both the switch and the fallback cast see the
         // corrected value and never the caller's original one. If the correction changes a value,
         // a case keyed on the original value is not reached, so new cases must be keyed on what
         // the correction returns.
         aField = GetCorrectedPjAssignmentField(aField);

         // Each case returns at once, so there is no fall-through and the order of cases does not
         // affect the result. Every listed case except pjAssignmentOwner returns a named PjField
         // member. Not all results are task fields: several cases return resource fields, so a
         // caller cannot assume the result belongs to the task side.
         switch (aField) {
         // Resource identity fields map to resource-side PjField members, not to task fields:
         // pjAssignmentResourceID gives pjResourceID and pjAssignmentResourceName gives
         // pjResourceName.
         case PjAssignmentField.pjAssignmentResourceID:
            return PjField.pjResourceID;

         case PjAssignmentField.pjAssignmentResourceName:
            return PjField.pjResourceName;

         // pjAssignmentUniqueID maps to the task-side pjTaskUniqueID rather than to a resource
         // field, so the result names a task field even though the input is an assignment field.
         case PjAssignmentField.pjAssignmentUniqueID:
            return PjField.pjTaskUniqueID;

         // From here through pjAssignmentBaselineWork, each work quantity maps to the task field
         // with the same suffix. For example, pjAssignmentRemainingOvertimeWork gives
         // pjTaskRemainingOvertimeWork.
         case PjAssignmentField.pjAssignmentWork:
            return PjField.pjTaskWork;

         case PjAssignmentField.pjAssignmentOvertimeWork:
            return PjField.pjTaskOvertimeWork;

         case PjAssignmentField.pjAssignmentActualWork:
            return PjField.pjTaskActualWork;

         case PjAssignmentField.pjAssignmentRegularWork:
            return PjField.pjTaskRegularWork;

         case PjAssignmentField.pjAssignmentRemainingWork:
            return PjField.pjTaskRemainingWork;

         case PjAssignmentField.pjAssignmentActualOvertimeWork:
            return PjField.pjTaskActualOvertimeWork;

         case PjAssignmentField.pjAssignmentRemainingOvertimeWork:
            return PjField.pjTaskRemainingOvertimeWork;

         case PjAssignmentField.pjAssignmentBaselineWork:
            return PjField.pjTaskBaselineWork;

         // Two results in this stretch do not follow the plain prefix swap: pjAssignmentPeak gives
         // pjTaskAssignmentPeakUnits, and pjAssignmentDelay gives pjTaskAssignmentDelay. A new
         // case therefore cannot be written by swapping the prefix alone; the target member has to
         // be checked against the PjField enum.
         case PjAssignmentField.pjAssignmentPeak:
            return PjField.pjTaskAssignmentPeakUnits;

         // Start, finish and their actual variants map one for one to the task fields with the
         // same suffix.
         case PjAssignmentField.pjAssignmentStart:
            return PjField.pjTaskStart;

         case PjAssignmentField.pjAssignmentFinish:
            return PjField.pjTaskFinish;

         case PjAssignmentField.pjAssignmentActualStart:
            return PjField.pjTaskActualStart;

         case PjAssignmentField.pjAssignmentActualFinish:
            return PjField.pjTaskActualFinish;

         case PjAssignmentField.pjAssignmentDelay:
            return PjField.pjTaskAssignmentDelay;

         // Cost fields, including the overtime, actual, remaining and baseline variants, follow
         // the same suffix rule: pjAssignmentActualOvertimeCost gives pjTaskActualOvertimeCost.
         case PjAssignmentField.pjAssignmentCost:
            return PjField.pjTaskCost;

         case PjAssignmentField.pjAssignmentOvertimeCost:
            return PjField.pjTaskOvertimeCost;

         case PjAssignmentField.pjAssignmentActualCost:
            return PjField.pjTaskActualCost;

         case PjAssignmentField.pjAssignmentRemainingCost:
            return PjField.pjTaskRemainingCost;

         case PjAssignmentField.pjAssignmentActualOvertimeCost:
            return PjField.pjTaskActualOvertimeCost;

         case PjAssignmentField.pjAssignmentRemainingOvertimeCost:
            return PjField.pjTaskRemainingOvertimeCost;

         case PjAssignmentField.pjAssignmentBaselineCost:
            return PjField.pjTaskBaselineCost;

         // The earned value fields BCWS, BCWP, ACWP, SV and the cost variance map to the task
         // fields with matching suffixes.
         case PjAssignmentField.pjAssignmentBCWS:
            return PjField.pjTaskBCWS;

         case PjAssignmentField.pjAssignmentBCWP:
            return PjField.pjTaskBCWP;

         case PjAssignmentField.pjAssignmentACWP:
            return PjField.pjTaskACWP;

         case PjAssignmentField.pjAssignmentSV:
            return PjField.pjTaskSV;

         case PjAssignmentField.pjAssignmentCostVariance:
            return PjField.pjTaskCostVariance;

         // Work contour and percent work complete keep their suffix on the task side.
         case PjAssignmentField.pjAssignmentWorkContour:
            return PjField.pjTaskWorkContour;

         case PjAssignmentField.pjAssignmentPercentWorkComplete:
            return PjField.pjTaskPercentWorkComplete;

         // Project, notes and the status fields from confirmed through team status pending map to
         // task fields with the same suffix. So do the cost rate table and the assignment units.
         case PjAssignmentField.pjAssignmentProject:
            return PjField.pjTaskProject;

         case PjAssignmentField.pjAssignmentNotes:
            return PjField.pjTaskNotes;

         case PjAssignmentField.pjAssignmentConfirmed:
            return PjField.pjTaskConfirmed;

         case PjAssignmentField.pjAssignmentResponsePending:
            return PjField.pjTaskResponsePending;

         case PjAssignmentField.pjAssignmentUpdateNeeded:
            return PjField.pjTaskUpdateNeeded;

         case PjAssignmentField.pjAssignmentTeamStatusPending:
            return PjField.pjTaskTeamStatusPending;

         case PjAssignmentField.pjAssignmentCostRateTable:
            return PjField.pjTaskCostRateTable;

         case PjAssignmentField.pjAssignmentAssignmentUnits:
            return PjField.pjTaskAssignmentUnits;

         // Custom text fields 1 to 30 keep their index, so pjAssignmentText17 gives pjTaskText17.
         // The listed range stops at 30; any higher-numbered text value passed in is not matched
         // here and reaches the final cast.
         case PjAssignmentField.pjAssignmentText1:
            return PjField.pjTaskText1;

         case PjAssignmentField.pjAssignmentText2:
            return PjField.pjTaskText2;

         case PjAssignmentField.pjAssignmentText3:
            return PjField.pjTaskText3;

         case PjAssignmentField.pjAssignmentText4:
            return PjField.pjTaskText4;

         case PjAssignmentField.pjAssignmentText5:
            return PjField.pjTaskText5;

         case PjAssignmentField.pjAssignmentText6:
            return PjField.pjTaskText6;

         case PjAssignmentField.pjAssignmentText7:
            return PjField.pjTaskText7;

         case PjAssignmentField.pjAssignmentText8:
            return PjField.pjTaskText8;

         case PjAssignmentField.pjAssignmentText9:
            return PjField.pjTaskText9;

         case PjAssignmentField.pjAssignmentText10:
            return PjField.pjTaskText10;

         case PjAssignmentField.pjAssignmentText11:
            return PjField.pjTaskText11;

         case PjAssignmentField.pjAssignmentText12:
            return PjField.pjTaskText12;

         case PjAssignmentField.pjAssignmentText13:
            return PjField.pjTaskText13;

         case PjAssignmentField.pjAssignmentText14:
            return PjField.pjTaskText14;

         case PjAssignmentField.pjAssignmentText15:
            return PjField.pjTaskText15;

         case PjAssignmentField.pjAssignmentText16:
            return PjField.pjTaskText16;

         case PjAssignmentField.pjAssignmentText17:
            return PjField.pjTaskText17;

         case PjAssignmentField.pjAssignmentText18:
            return PjField.pjTaskText18;

         case PjAssignmentField.pjAssignmentText19:
            return PjField.pjTaskText19;

         case PjAssignmentField.pjAssignmentText20:
            return PjField.pjTaskText20;

         case PjAssignmentField.pjAssignmentText21:
            return PjField.pjTaskText21;

         case PjAssignmentField.pjAssignmentText22:
            return PjField.pjTaskText22;

         case PjAssignmentField.pjAssignmentText23:
            return PjField.pjTaskText23;

         case PjAssignmentField.pjAssignmentText24:
            return PjField.pjTaskText24;

         case PjAssignmentField.pjAssignmentText25:
            return PjField.pjTaskText25;

         case PjAssignmentField.pjAssignmentText26:
            return PjField.pjTaskText26;

         case PjAssignmentField.pjAssignmentText27:
            return PjField.pjTaskText27;

         case PjAssignmentField.pjAssignmentText28:
            return PjField.pjTaskText28;

         case PjAssignmentField.pjAssignmentText29:
            return PjField.pjTaskText29;

         case PjAssignmentField.pjAssignmentText30:
            return PjField.pjTaskText30;

         // Custom start dates 1 to 10 keep their index, so pjAssignmentStart6 gives pjTaskStart6.
         case PjAssignmentField.pjAssignmentStart1:
            return PjField.pjTaskStart1;

         case PjAssignmentField.pjAssignmentStart2:
            return PjField.pjTaskStart2;

         case PjAssignmentField.pjAssignmentStart3:
            return PjField.pjTaskStart3;

         case PjAssignmentField.pjAssignmentStart4:
            return PjField.pjTaskStart4;

         case PjAssignmentField.pjAssignmentStart5:
            return PjField.pjTaskStart5;

         case PjAssignmentField.pjAssignmentStart6:
            return PjField.pjTaskStart6;

         case PjAssignmentField.pjAssignmentStart7:
            return PjField.pjTaskStart7;

         case PjAssignmentField.pjAssignmentStart8:
            return PjField.pjTaskStart8;

         case PjAssignmentField.pjAssignmentStart9:
            return PjField.pjTaskStart9;

         case PjAssignmentField.pjAssignmentStart10:
            return PjField.pjTaskStart10;

         // Custom finish dates 1 to 10 keep their index in the same way as the start dates above.
         case PjAssignmentField.pjAssignmentFinish1:
            return PjField.pjTaskFinish1;

         case PjAssignmentField.pjAssignmentFinish2:
            return PjField.pjTaskFinish2;

         case PjAssignmentField.pjAssignmentFinish3:
            return PjField.pjTaskFinish3;

         case PjAssignmentField.pjAssignmentFinish4:
            return PjField.pjTaskFinish4;

         case PjAssignmentField.pjAssignmentFinish5:
            return PjField.pjTaskFinish5;

         case PjAssignmentField.pjAssignmentFinish6:
            return PjField.pjTaskFinish6;

         case PjAssignmentField.pjAssignmentFinish7:
            return PjField.pjTaskFinish7;

         case PjAssignmentField.pjAssignmentFinish8:
            return PjField.pjTaskFinish8;

         case PjAssignmentField.pjAssignmentFinish9:
            return PjField.pjTaskFinish9;

         case PjAssignmentField.pjAssignmentFinish10:
            return PjField.pjTaskFinish10;

         // Custom numbers 1 to 20 map to pjTaskNumber1 through pjTaskNumber20 with the index
         // unchanged.
         case PjAssignmentField.pjAssignmentNumber1:
            return PjField.pjTaskNumber1;

         case PjAssignmentField.pjAssignmentNumber2:
            return PjField.pjTaskNumber2;

         case PjAssignmentField.pjAssignmentNumber3:
            return PjField.pjTaskNumber3;

         case PjAssignmentField.pjAssignmentNumber4:
            return PjField.pjTaskNumber4;

         case PjAssignmentField.pjAssignmentNumber5:
            return PjField.pjTaskNumber5;

         case PjAssignmentField.pjAssignmentNumber6:
            return PjField.pjTaskNumber6;

         case PjAssignmentField.pjAssignmentNumber7:
            return PjField.pjTaskNumber7;

         case PjAssignmentField.pjAssignmentNumber8:
            return PjField.pjTaskNumber8;

         case PjAssignmentField.pjAssignmentNumber9:
            return PjField.pjTaskNumber9;

         case PjAssignmentField.pjAssignmentNumber10:
            return PjField.pjTaskNumber10;

         case PjAssignmentField.pjAssignmentNumber11:
            return PjField.pjTaskNumber11;

         case PjAssignmentField.pjAssignmentNumber12:
            return PjField.pjTaskNumber12;

         case PjAssignmentField.pjAssignmentNumber13:
            return PjField.pjTaskNumber13;

         case PjAssignmentField.pjAssignmentNumber14:
            return PjField.pjTaskNumber14;

         case PjAssignmentField.pjAssignmentNumber15:
            return PjField.pjTaskNumber15;

         case PjAssignmentField.pjAssignmentNumber16:
            return PjField.pjTaskNumber16;

         case PjAssignmentField.pjAssignmentNumber17:
            return PjField.pjTaskNumber17;

         case PjAssignmentField.pjAssignmentNumber18:
            return PjField.pjTaskNumber18;

         case PjAssignmentField.pjAssignmentNumber19:
            return PjField.pjTaskNumber19;

         case PjAssignmentField.pjAssignmentNumber20:
            return PjField.pjTaskNumber20;

         // Custom durations 1 to 10 keep their index, so pjAssignmentDuration4 gives
         // pjTaskDuration4.
         case PjAssignmentField.pjAssignmentDuration1:
            return PjField.pjTaskDuration1;

         case PjAssignmentField.pjAssignmentDuration2:
            return PjField.pjTaskDuration2;

         case PjAssignmentField.pjAssignmentDuration3:
            return PjField.pjTaskDuration3;

         case PjAssignmentField.pjAssignmentDuration4:
            return PjField.pjTaskDuration4;

         case PjAssignmentField.pjAssignmentDuration5:
            return PjField.pjTaskDuration5;

         case PjAssignmentField.pjAssignmentDuration6:
            return PjField.pjTaskDuration6;

         case PjAssignmentField.pjAssignmentDuration7:
            return PjField.pjTaskDuration7;

         case PjAssignmentField.pjAssignmentDuration8:
            return PjField.pjTaskDuration8;

         case PjAssignmentField.pjAssignmentDuration9:
            return PjField.pjTaskDuration9;

         case PjAssignmentField.pjAssignmentDuration10:
            return PjField.pjTaskDuration10;

         // Custom costs 1 to 10 keep their index, so pjAssignmentCost4 gives pjTaskCost4.
         case PjAssignmentField.pjAssignmentCost1:
            return PjField.pjTaskCost1;

         case PjAssignmentField.pjAssignmentCost2:
            return PjField.pjTaskCost2;

         case PjAssignmentField.pjAssignmentCost3:
            return PjField.pjTaskCost3;

         case PjAssignmentField.pjAssignmentCost4:
            return PjField.pjTaskCost4;

         case PjAssignmentField.pjAssignmentCost5:
            return PjField.pjTaskCost5;

         case PjAssignmentField.pjAssignmentCost6:
            return PjField.pjTaskCost6;

         case PjAssignmentField.pjAssignmentCost7:
            return PjField.pjTaskCost7;

         case PjAssignmentField.pjAssignmentCost8:
            return PjField.pjTaskCost8;

         case PjAssignmentField.pjAssignmentCost9:
            return PjField.pjTaskCost9;

         case PjAssignmentField.pjAssignmentCost10:
            return PjField.pjTaskCost10;

         // Custom dates 1 to 10 keep their index, so pjAssignmentDate4 gives pjTaskDate4.
         case PjAssignmentField.pjAssignmentDate1:
            return PjField.pjTaskDate1;

         case PjAssignmentField.pjAssignmentDate2:
            return PjField.pjTaskDate2;

         case PjAssignmentField.pjAssignmentDate3:
            return PjField.pjTaskDate3;

         case PjAssignmentField.pjAssignmentDate4:
            return PjField.pjTaskDate4;

         case PjAssignmentField.pjAssignmentDate5:
            return PjField.pjTaskDate5;

         case PjAssignmentField.pjAssignmentDate6:
            return PjField.pjTaskDate6;

         case PjAssignmentField.pjAssignmentDate7:
            return PjField.pjTaskDate7;

         case PjAssignmentField.pjAssignmentDate8:
            return PjField.pjTaskDate8;

         case PjAssignmentField.pjAssignmentDate9:
            return PjField.pjTaskDate9;

         case PjAssignmentField.pjAssignmentDate10:
            return PjField.pjTaskDate10;

         // Custom flags 1 to 20 keep their index, so pjAssignmentFlag20 returns pjTaskFlag20.
         case PjAssignmentField.pjAssignmentFlag1:
            return PjField.pjTaskFlag1;

         case PjAssignmentField.pjAssignmentFlag2:
            return PjField.pjTaskFlag2;

         case PjAssignmentField.pjAssignmentFlag3:
            return PjField.pjTaskFlag3;

         case PjAssignmentField.pjAssignmentFlag4:
            return PjField.pjTaskFlag4;

         case PjAssignmentField.pjAssignmentFlag5:
            return PjField.pjTaskFlag5;

         case PjAssignmentField.pjAssignmentFlag6:
            return PjField.pjTaskFlag6;

         case PjAssignmentField.pjAssignmentFlag7:
            return PjField.pjTaskFlag7;

         case PjAssignmentField.pjAssignmentFlag8:
            return PjField.pjTaskFlag8;

         case PjAssignmentField.pjAssignmentFlag9:
            return PjField.pjTaskFlag9;

         case PjAssignmentField.pjAssignmentFlag10:
            return PjField.pjTaskFlag10;

         case PjAssignmentField.pjAssignmentFlag11:
            return PjField.pjTaskFlag11;

         case PjAssignmentField.pjAssignmentFlag12:
            return PjField.pjTaskFlag12;

         case PjAssignmentField.pjAssignmentFlag13:
            return PjField.pjTaskFlag13;

         case PjAssignmentField.pjAssignmentFlag14:
            return PjField.pjTaskFlag14;

         case PjAssignmentField.pjAssignmentFlag15:
            return PjField.pjTaskFlag15;

         case PjAssignmentField.pjAssignmentFlag16:
            return PjField.pjTaskFlag16;

         case PjAssignmentField.pjAssignmentFlag17:
            return PjField.pjTaskFlag17;

         case PjAssignmentField.pjAssignmentFlag18:
            return PjField.pjTaskFlag18;

         case PjAssignmentField.pjAssignmentFlag19:
            return PjField.pjTaskFlag19;

         case PjAssignmentField.pjAssignmentFlag20:
            return PjField.pjTaskFlag20;

         // Linked fields and the overallocation flag map by suffix to their task counterparts.
         case PjAssignmentField.pjAssignmentLinkedFields:
            return PjField.pjTaskLinkedFields;

         case PjAssignmentField.pjAssignmentOverallocated:
            return PjField.pjTaskOverallocated;

         // pjAssignmentTaskSummaryName returns pjTaskSummary, the same result as
         // pjAssignmentSummary further down. Because two inputs share one output, the mapping is
         // many-to-one here and cannot be inverted by looking up the result.
         case PjAssignmentField.pjAssignmentTaskSummaryName:
            return PjField.pjTaskSummary;

         // The name changes on the task side: pjAssignmentLevelingDelay gives pjTaskLevelDelay.
         case PjAssignmentField.pjAssignmentLevelingDelay:
            return PjField.pjTaskLevelDelay;

         // The unnumbered baseline start and finish map to pjTaskBaselineStart and
         // pjTaskBaselineFinish. The numbered baselines 1 to 10 are handled further down.
         case PjAssignmentField.pjAssignmentBaselineStart:
            return PjField.pjTaskBaselineStart;

         case PjAssignmentField.pjAssignmentBaselineFinish:
            return PjField.pjTaskBaselineFinish;

         // Hyperlink fields map by suffix, with one difference in capitalization:
         // pjAssignmentHyperlinkHREF gives pjTaskHyperlinkHref.
         case PjAssignmentField.pjAssignmentHyperlink:
            return PjField.pjTaskHyperlink;

         case PjAssignmentField.pjAssignmentHyperlinkAddress:
            return PjField.pjTaskHyperlinkAddress;

         case PjAssignmentField.pjAssignmentHyperlinkSubAddress:
            return PjField.pjTaskHyperlinkSubAddress;

         case PjAssignmentField.pjAssignmentHyperlinkHREF:
            return PjField.pjTaskHyperlinkHref;

         case PjAssignmentField.pjAssignmentHyperlinkScreenTip:
            return PjField.pjTaskHyperlinkScreenTip;

         // Index, the variance fields and VAC keep their suffix on the task side.
         case PjAssignmentField.pjAssignmentIndex:
            return PjField.pjTaskIndex;

         case PjAssignmentField.pjAssignmentCV:
            return PjField.pjTaskCV;

         case PjAssignmentField.pjAssignmentWorkVariance:
            return PjField.pjTaskWorkVariance;

         case PjAssignmentField.pjAssignmentStartVariance:
            return PjField.pjTaskStartVariance;

         case PjAssignmentField.pjAssignmentFinishVariance:
            return PjField.pjTaskFinishVariance;

         case PjAssignmentField.pjAssignmentVAC:
            return PjField.pjTaskVAC;

         // WBS and the outline number map to task fields. pjAssignmentTaskOutlineNumber loses its
         // Assignment prefix and becomes pjTaskOutlineNumber.
         case PjAssignmentField.pjAssignmentWBS:
            return PjField.pjTaskWBS;

         case PjAssignmentField.pjAssignmentTaskOutlineNumber:
            return PjField.pjTaskOutlineNumber;

         // Numbered baselines 1 to 10 each add four cases in the order Work, Cost, Start, Finish,
         // 40 cases in all. The baseline number carries over, so pjAssignmentBaseline7Cost gives
         // pjTaskBaseline7Cost.
         case PjAssignmentField.pjAssignmentBaseline1Work:
            return PjField.pjTaskBaseline1Work;

         case PjAssignmentField.pjAssignmentBaseline1Cost:
            return PjField.pjTaskBaseline1Cost;

         case PjAssignmentField.pjAssignmentBaseline1Start:
            return PjField.pjTaskBaseline1Start;

         case PjAssignmentField.pjAssignmentBaseline1Finish:
            return PjField.pjTaskBaseline1Finish;

         case PjAssignmentField.pjAssignmentBaseline2Work:
            return PjField.pjTaskBaseline2Work;

         case PjAssignmentField.pjAssignmentBaseline2Cost:
            return PjField.pjTaskBaseline2Cost;

         case PjAssignmentField.pjAssignmentBaseline2Start:
            return PjField.pjTaskBaseline2Start;

         case PjAssignmentField.pjAssignmentBaseline2Finish:
            return PjField.pjTaskBaseline2Finish;

         case PjAssignmentField.pjAssignmentBaseline3Work:
            return PjField.pjTaskBaseline3Work;

         case PjAssignmentField.pjAssignmentBaseline3Cost:
            return PjField.pjTaskBaseline3Cost;

         case PjAssignmentField.pjAssignmentBaseline3Start:
            return PjField.pjTaskBaseline3Start;

         case PjAssignmentField.pjAssignmentBaseline3Finish:
            return PjField.pjTaskBaseline3Finish;

         case PjAssignmentField.pjAssignmentBaseline4Work:
            return PjField.pjTaskBaseline4Work;

         case PjAssignmentField.pjAssignmentBaseline4Cost:
            return PjField.pjTaskBaseline4Cost;

         case PjAssignmentField.pjAssignmentBaseline4Start:
            return PjField.pjTaskBaseline4Start;

         case PjAssignmentField.pjAssignmentBaseline4Finish:
            return PjField.pjTaskBaseline4Finish;

         case PjAssignmentField.pjAssignmentBaseline5Work:
            return PjField.pjTaskBaseline5Work;

         case PjAssignmentField.pjAssignmentBaseline5Cost:
            return PjField.pjTaskBaseline5Cost;

         case PjAssignmentField.pjAssignmentBaseline5Start:
            return PjField.pjTaskBaseline5Start;

         case PjAssignmentField.pjAssignmentBaseline5Finish:
            return PjField.pjTaskBaseline5Finish;

         case PjAssignmentField.pjAssignmentBaseline6Work:
            return PjField.pjTaskBaseline6Work;

         case PjAssignmentField.pjAssignmentBaseline6Cost:
            return PjField.pjTaskBaseline6Cost;

         case PjAssignmentField.pjAssignmentBaseline6Start:
            return PjField.pjTaskBaseline6Start;

         case PjAssignmentField.pjAssignmentBaseline6Finish:
            return PjField.pjTaskBaseline6Finish;

         case PjAssignmentField.pjAssignmentBaseline7Work:
            return PjField.pjTaskBaseline7Work;

         case PjAssignmentField.pjAssignmentBaseline7Cost:
            return PjField.pjTaskBaseline7Cost;

         case PjAssignmentField.pjAssignmentBaseline7Start:
            return PjField.pjTaskBaseline7Start;

         case PjAssignmentField.pjAssignmentBaseline7Finish:
            return PjField.pjTaskBaseline7Finish;

         case PjAssignmentField.pjAssignmentBaseline8Work:
            return PjField.pjTaskBaseline8Work;

         case PjAssignmentField.pjAssignmentBaseline8Cost:
            return PjField.pjTaskBaseline8Cost;

         case PjAssignmentField.pjAssignmentBaseline8Start:
            return PjField.pjTaskBaseline8Start;

         case PjAssignmentField.pjAssignmentBaseline8Finish:
            return PjField.pjTaskBaseline8Finish;

         case PjAssignmentField.pjAssignmentBaseline9Work:
            return PjField.pjTaskBaseline9Work;

         case PjAssignmentField.pjAssignmentBaseline9Cost:
            return PjField.pjTaskBaseline9Cost;

         case PjAssignmentField.pjAssignmentBaseline9Start:
            return PjField.pjTaskBaseline9Start;

         case PjAssignmentField.pjAssignmentBaseline9Finish:
            return PjField.pjTaskBaseline9Finish;

         case PjAssignmentField.pjAssignmentBaseline10Work:
            return PjField.pjTaskBaseline10Work;

         case PjAssignmentField.pjAssignmentBaseline10Cost:
            return PjField.pjTaskBaseline10Cost;

         case PjAssignmentField.pjAssignmentBaseline10Start:
            return PjField.pjTaskBaseline10Start;

         case PjAssignmentField.pjAssignmentBaseline10Finish:
            return PjField.pjTaskBaseline10Finish;

         // The owner field is the one listed case whose result is not a named PjField member. It
         // returns TaskOwnerField, the cast constant declared at the top of the class.
         case PjAssignmentField.pjAssignmentOwner:
            return TaskOwnerField;

         // Resource type and the protected actual work fields map to task fields. The overtime one
         // is spelled differently on each side: pjAssignmentActualOvtWorkProtected gives
         // pjTaskActualOvertimeWorkProtected.
         case PjAssignmentField.pjAssignmentResourceType:
            return PjField.pjTaskResourceType;

         case PjAssignmentField.pjAssignmentActualWorkProtected:
            return PjField.pjTaskActualWorkProtected;

         case PjAssignmentField.pjAssignmentActualOvtWorkProtected:
            return PjField.pjTaskActualOvertimeWorkProtected;

         case PjAssignmentField.pjAssignmentCreated:
            return PjField.pjTaskCreated;

         // pjAssignmentGuid returns pjTaskGuid, the same result as pjAssignmentTaskGuid below, so
         // both of these inputs resolve to one task GUID field.
         case PjAssignmentField.pjAssignmentGuid:
            return PjField.pjTaskGuid;

         case PjAssignmentField.pjAssignmentSummary:
            return PjField.pjTaskSummary;

         // Budget work and cost, and the unnumbered baseline budget pair, map by suffix to the
         // task budget fields.
         case PjAssignmentField.pjAssignmentBudgetWork:
            return PjField.pjTaskBudgetWork;

         case PjAssignmentField.pjAssignmentBudgetCost:
            return PjField.pjTaskBudgetCost;

         case PjAssignmentField.pjAssignmentBaselineBudgetWork:
            return PjField.pjTaskBaselineBudgetWork;

         case PjAssignmentField.pjAssignmentBaselineBudgetCost:
            return PjField.pjTaskBaselineBudgetCost;

         // Baselines 1 to 10 each add a budget work case followed by a budget cost case, 20 cases
         // in all, with the baseline number unchanged. For example,
         // pjAssignmentBaseline3BudgetWork gives pjTaskBaseline3BudgetWork.
         case PjAssignmentField.pjAssignmentBaseline1BudgetWork:
            return PjField.pjTaskBaseline1BudgetWork;

         case PjAssignmentField.pjAssignmentBaseline1BudgetCost:
            return PjField.pjTaskBaseline1BudgetCost;

         case PjAssignmentField.pjAssignmentBaseline2BudgetWork:
            return PjField.pjTaskBaseline2BudgetWork;

         case PjAssignmentField.pjAssignmentBaseline2BudgetCost:
            return PjField.pjTaskBaseline2BudgetCost;

         case PjAssignmentField.pjAssignmentBaseline3BudgetWork:
            return PjField.pjTaskBaseline3BudgetWork;

         case PjAssignmentField.pjAssignmentBaseline3BudgetCost:
            return PjField.pjTaskBaseline3BudgetCost;

         case PjAssignmentField.pjAssignmentBaseline4BudgetWork:
            return PjField.pjTaskBaseline4BudgetWork;

         case PjAssignmentField.pjAssignmentBaseline4BudgetCost:
            return PjField.pjTaskBaseline4BudgetCost;

         case PjAssignmentField.pjAssignmentBaseline5BudgetWork:
            return PjField.pjTaskBaseline5BudgetWork;

         case PjAssignmentField.pjAssignmentBaseline5BudgetCost:
            return PjField.pjTaskBaseline5BudgetCost;

         case PjAssignmentField.pjAssignmentBaseline6BudgetWork:
            return PjField.pjTaskBaseline6BudgetWork;

         case PjAssignmentField.pjAssignmentBaseline6BudgetCost:
            return PjField.pjTaskBaseline6BudgetCost;

         case PjAssignmentField.pjAssignmentBaseline7BudgetWork:
            return PjField.pjTaskBaseline7BudgetWork;

         case PjAssignmentField.pjAssignmentBaseline7BudgetCost:
            return PjField.pjTaskBaseline7BudgetCost;

         case PjAssignmentField.pjAssignmentBaseline8BudgetWork:
            return PjField.pjTaskBaseline8BudgetWork;

         case PjAssignmentField.pjAssignmentBaseline8BudgetCost:
            return PjField.pjTaskBaseline8BudgetCost;

         case PjAssignmentField.pjAssignmentBaseline9BudgetWork:
            return PjField.pjTaskBaseline9BudgetWork;

         case PjAssignmentField.pjAssignmentBaseline9BudgetCost:
            return PjField.pjTaskBaseline9BudgetCost;

         case PjAssignmentField.pjAssignmentBaseline10BudgetWork:
            return PjField.pjTaskBaseline10BudgetWork;

         case PjAssignmentField.pjAssignmentBaseline10BudgetCost:
            return PjField.pjTaskBaseline10BudgetCost;

         // pjAssignmentResourceGuid gets a resource-side result, pjResourceGuid, while
         // pjAssignmentTaskGuid just below returns the task GUID.
         case PjAssignmentField.pjAssignmentResourceGuid:
            return PjField.pjResourceGuid;

         case PjAssignmentField.pjAssignmentTaskGuid:
            return PjField.pjTaskGuid;

         // Enterprise resource outline codes 1 to 29 map to the resource-side enterprise outline
         // codes with the same index, so Code12 gives pjResourceEnterpriseOutlineCode12. Any
         // higher-numbered code is not listed and falls to the final cast.
         case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode1:
            return PjField.pjResourceEnterpriseOutlineCode1;

         case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode2:
            return PjField.pjResourceEnterpriseOutlineCode2;

         case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode3:
            return PjField.pjResourceEnterpriseOutlineCode3;

         case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode4:
            return PjField.pjResourceEnterpriseOutlineCode4;

         case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode5:
            return PjField.pjResourceEnterpriseOutlineCode5;

         case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode6:
            return PjField.pjResourceEnterpriseOutlineCode6;

         case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode7:
            return PjField.pjResourceEnterpriseOutlineCode7;

         case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode8:
            return PjField.pjResourceEnterpriseOutlineCode8;

         case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode9:
            return PjField.pjResourceEnterpriseOutlineCode9;

         case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode10:
            return PjField.pjResourceEnterpriseOutlineCode10;

         case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode11:
            return PjField.pjResourceEnterpriseOutlineCode11;

         case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode12:
            return PjField.pjResourceEnterpriseOutlineCode12;

         case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode13:
            return PjField.pjResourceEnterpriseOutlineCode13;

         case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode14:
            return PjField.pjResourceEnterpriseOutlineCode14;

         case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode15:
            return PjField.pjResourceEnterpriseOutlineCode15;

         case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode16:
            return PjField.pjResourceEnterpriseOutlineCode16;

         case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode17:
            return PjField.pjResourceEnterpriseOutlineCode17;

         case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode18:
            return PjField.pjResourceEnterpriseOutlineCode18;

         case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode19:
            return PjField.pjResourceEnterpriseOutlineCode19;

         case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode20:
            return PjField.pjResourceEnterpriseOutlineCode20;

         case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode21:
            return PjField.pjResourceEnterpriseOutlineCode21;

         case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode22:
            return PjField.pjResourceEnterpriseOutlineCode22;

         case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode23:
            return PjField.pjResourceEnterpriseOutlineCode23;

         case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode24:
            return PjField.pjResourceEnterpriseOutlineCode24;

         case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode25:
            return PjField.pjResourceEnterpriseOutlineCode25;

         case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode26:
            return PjField.pjResourceEnterpriseOutlineCode26;

         case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode27:
            return PjField.pjResourceEnterpriseOutlineCode27;

         case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode28:
            return PjField.pjResourceEnterpriseOutlineCode28;

         case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode29:
            return PjField.pjResourceEnterpriseOutlineCode29;

         // The enterprise RBS and team member assignment fields map to the matching resource
         // enterprise fields.
         case PjAssignmentField.pjAssignmentEnterpriseResourceRBS:
            return PjField.pjResourceEnterpriseRBS;

         case PjAssignmentField.pjAssignmentEnterpriseTeamMember:
            return PjField.pjResourceEnterpriseTeamMember;

         // Only enterprise resource multi-value fields 20 to 29 are listed, each keeping its
         // index. Any other multi-value number reaches the final cast unchanged.
         case PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue20:
            return PjField.pjResourceEnterpriseMultiValue20;

         case PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue21:
            return PjField.pjResourceEnterpriseMultiValue21;

         case PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue22:
            return PjField.pjResourceEnterpriseMultiValue22;

         case PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue23:
            return PjField.pjResourceEnterpriseMultiValue23;

         case PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue24:
            return PjField.pjResourceEnterpriseMultiValue24;

         case PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue25:
            return PjField.pjResourceEnterpriseMultiValue25;

         case PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue26:
            return PjField.pjResourceEnterpriseMultiValue26;

         case PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue27:
            return PjField.pjResourceEnterpriseMultiValue27;

         case PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue28:
            return PjField.pjResourceEnterpriseMultiValue28;

         case PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue29:
            return PjField.pjResourceEnterpriseMultiValue29;

         // The resource request type maps to pjTaskDemandedRequested, a target whose name shares
         // no suffix with the input.
         case PjAssignmentField.pjAssignmentResourceRequestType:
            return PjField.pjTaskDemandedRequested;

         // These cases use the private constants instead of enum members, and the switch compares
         // numeric values. A corrected input equal to 255869008 lands here and returns
         // pjTaskOutlineCode1. Each further constant moves both sides up by one, ending with
         // Code10 giving pjTaskOutlineCode10.
         case AssignmentEnterpriseTaskOutlineCode1:
            return PjField.pjTaskOutlineCode1;

         case AssignmentEnterpriseTaskOutlineCode2:
            return PjField.pjTaskOutlineCode2;

         case AssignmentEnterpriseTaskOutlineCode3:
            return PjField.pjTaskOutlineCode3;

         case AssignmentEnterpriseTaskOutlineCode4:
            return PjField.pjTaskOutlineCode4;

         case AssignmentEnterpriseTaskOutlineCode5:
            return PjField.pjTaskOutlineCode5;

         case AssignmentEnterpriseTaskOutlineCode6:
            return PjField.pjTaskOutlineCode6;

         case AssignmentEnterpriseTaskOutlineCode7:
            return PjField.pjTaskOutlineCode7;

         case AssignmentEnterpriseTaskOutlineCode8:
            return PjField.pjTaskOutlineCode8;

         case AssignmentEnterpriseTaskOutlineCode9:
            return PjField.pjTaskOutlineCode9;

         case AssignmentEnterpriseTaskOutlineCode10:
            return PjField.pjTaskOutlineCode10;
         }

         // Reached for any corrected value not matched above. The cast keeps the integer as it is,
         // so an unlisted assignment field with numeric value N comes back as PjField with value
         // N. Nothing here checks that N names a defined PjField member or a task field, so a
         // caller that needs a defined member has to check it.
         return (PjField)aField;
      }
   }
}
