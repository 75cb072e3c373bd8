/*
 * Turns a Project column identifier given as a PjField into the PjAssignmentField that addresses
 * the matching value on an assignment row. Most inputs are task-level columns, and some are
 * resource-level columns. One switch statement does all the work: each recognised input returns
 * its paired assignment field at once, and anything else throws ArgumentOutOfRangeException. No
 * fields, caches or other shared state are involved, so calls can be made in any order. Most pairs
 * match by name suffix, and the few renamed pairs and named constants are noted where they occur.
 */
using Microsoft.Office.Interop.MSProject;
using System;

namespace MSProjectUtilities.Utilities
{
    public static partial class MSPAssignmentUtilities
    {
        /// <summary>
        /// Maps a task-level or resource-level PjField to the PjAssignmentField that holds the same
        /// value on an assignment. It is a pure lookup with no state, so repeated calls with the
        /// same input always give the same result. The input is not limited to task fields:
        /// resource ID, name, GUID, enterprise outline codes, RBS, team member and multi-value
        /// fields are also accepted. Each case returns at once, so the order of the cases has no
        /// effect on the result. When adding a mapping, note that two PjField members with the same
        /// underlying value cannot both appear as labels.
        /// </summary>
        public static PjAssignmentField PjFieldToPjAssignmentField(PjField field)
        {
            // There is no fall-through between cases. Every label either returns one assignment
            // field or reaches the throwing default, so no input yields a partial or default
            // value.
            switch (field)
            {
                // Resource columns come first. pjResourceID resolves to the assignment's copy of
                // its resource's ID, not to an identifier of the assignment itself. For example, a
                // caller passing pjResourceID while walking assignment rows gets
                // pjAssignmentResourceID back, and so reads the ID of whichever resource that row
                // is assigned to. The name case just below works the same way and yields the
                // resource name seen from the assignment.
                case PjField.pjResourceID:
                    return PjAssignmentField.pjAssignmentResourceID;
                case PjField.pjResourceName:
                    return PjAssignmentField.pjAssignmentResourceName;
                // The task's unique ID is sent to the assignment's own unique ID, not to a task-ID
                // column on the assignment. The result therefore identifies the assignment row,
                // not the task it belongs to.
                case PjField.pjTaskUniqueID:
                    return PjAssignmentField.pjAssignmentUniqueID;
                // The work fields pair by suffix: total, overtime, actual, regular, remaining,
                // actual overtime, remaining overtime and baseline work each go to the assignment
                // field with the same suffix. Tracing one case, pjTaskRemainingWork matches here
                // and returns pjAssignmentRemainingWork. Every return is a valid
                // PjAssignmentField, so swapping two of these lines would still compile and run
                // while reading the wrong work figure. Edits here must keep each suffix matched to
                // itself.
                case PjField.pjTaskWork:
                    return PjAssignmentField.pjAssignmentWork;
                case PjField.pjTaskOvertimeWork:
                    return PjAssignmentField.pjAssignmentOvertimeWork;
                case PjField.pjTaskActualWork:
                    return PjAssignmentField.pjAssignmentActualWork;
                case PjField.pjTaskRegularWork:
                    return PjAssignmentField.pjAssignmentRegularWork;
                case PjField.pjTaskRemainingWork:
                    return PjAssignmentField.pjAssignmentRemainingWork;
                case PjField.pjTaskActualOvertimeWork:
                    return PjAssignmentField.pjAssignmentActualOvertimeWork;
                case PjField.pjTaskRemainingOvertimeWork:
                    return PjAssignmentField.pjAssignmentRemainingOvertimeWork;
                // pjTaskBaselineWork is the unnumbered baseline. Numbered baselines 1 to 10 have
                // their own block further down, so pjTaskBaseline1Work does not arrive at this
                // case.
                case PjField.pjTaskBaselineWork:
                    return PjAssignmentField.pjAssignmentBaselineWork;
                // The task field for assignment peak units maps to the assignment's peak field,
                // whose name drops the "Units" part.
                case PjField.pjTaskAssignmentPeakUnits:
                    return PjAssignmentField.pjAssignmentPeak;
                // Scheduled start and finish dates follow the same suffix rule. pjTaskStart
                // returns pjAssignmentStart and pjTaskFinish returns pjAssignmentFinish, each
                // naming the assignment's own dates.
                case PjField.pjTaskStart:
                    return PjAssignmentField.pjAssignmentStart;
                case PjField.pjTaskFinish:
                    return PjAssignmentField.pjAssignmentFinish;
                // Actual start and finish map to the assignment's actual dates, which are kept
                // apart from the scheduled dates just above. pjTaskActualFinish, for example,
                // returns pjAssignmentActualFinish rather than pjAssignmentFinish.
                case PjField.pjTaskActualStart:
                    return PjAssignmentField.pjAssignmentActualStart;
                case PjField.pjTaskActualFinish:
                    return PjAssignmentField.pjAssignmentActualFinish;
                case PjField.pjTaskAssignmentDelay:
                    return PjAssignmentField.pjAssignmentDelay;
                // Cost fields follow the work pattern: total, overtime, actual, remaining, actual
                // overtime, remaining overtime and baseline cost each keep their suffix. For
                // instance, pjTaskOvertimeCost returns pjAssignmentOvertimeCost. The custom Cost1
                // to Cost10 fields and the budget cost fields have their own blocks below, not
                // this one.
                case PjField.pjTaskCost:
                    return PjAssignmentField.pjAssignmentCost;
                case PjField.pjTaskOvertimeCost:
                    return PjAssignmentField.pjAssignmentOvertimeCost;
                case PjField.pjTaskActualCost:
                    return PjAssignmentField.pjAssignmentActualCost;
                case PjField.pjTaskRemainingCost:
                    return PjAssignmentField.pjAssignmentRemainingCost;
                case PjField.pjTaskActualOvertimeCost:
                    return PjAssignmentField.pjAssignmentActualOvertimeCost;
                case PjField.pjTaskRemainingOvertimeCost:
                    return PjAssignmentField.pjAssignmentRemainingOvertimeCost;
                // This baseline cost is the unnumbered baseline, matching pjTaskBaselineWork in
                // the work block. Numbered baseline costs are paired later, together with their
                // work, start and finish.
                case PjField.pjTaskBaselineCost:
                    return PjAssignmentField.pjAssignmentBaselineCost;
                // Earned value fields map one to one: BCWS, BCWP, ACWP and SV keep their
                // abbreviations on the assignment side, and pjTaskCostVariance returns
                // pjAssignmentCostVariance. VAC and the short CV form sit with the other variance
                // fields further down.
                case PjField.pjTaskBCWS:
                    return PjAssignmentField.pjAssignmentBCWS;
                case PjField.pjTaskBCWP:
                    return PjAssignmentField.pjAssignmentBCWP;
                case PjField.pjTaskACWP:
                    return PjAssignmentField.pjAssignmentACWP;
                case PjField.pjTaskSV:
                    return PjAssignmentField.pjAssignmentSV;
                case PjField.pjTaskCostVariance:
                    return PjAssignmentField.pjAssignmentCostVariance;
                // Work contour and percent work complete pair by name. pjTaskWorkContour returns
                // pjAssignmentWorkContour and pjTaskPercentWorkComplete returns
                // pjAssignmentPercentWorkComplete.
                case PjField.pjTaskWorkContour:
                    return PjAssignmentField.pjAssignmentWorkContour;
                case PjField.pjTaskPercentWorkComplete:
                    return PjAssignmentField.pjAssignmentPercentWorkComplete;
                // Project and notes pair by name. A caller passing pjTaskNotes gets
                // pjAssignmentNotes back, not any task-level field.
                case PjField.pjTaskProject:
                    return PjAssignmentField.pjAssignmentProject;
                case PjField.pjTaskNotes:
                    return PjAssignmentField.pjAssignmentNotes;
                // The four status fields, Confirmed, ResponsePending, UpdateNeeded and
                // TeamStatusPending, map by name, each to the assignment field with the same
                // suffix. For example, pjTaskConfirmed returns pjAssignmentConfirmed.
                case PjField.pjTaskConfirmed:
                    return PjAssignmentField.pjAssignmentConfirmed;
                case PjField.pjTaskResponsePending:
                    return PjAssignmentField.pjAssignmentResponsePending;
                case PjField.pjTaskUpdateNeeded:
                    return PjAssignmentField.pjAssignmentUpdateNeeded;
                case PjField.pjTaskTeamStatusPending:
                    return PjAssignmentField.pjAssignmentTeamStatusPending;
                // The cost rate table field maps by name to the assignment's cost rate table
                // field.
                case PjField.pjTaskCostRateTable:
                    return PjAssignmentField.pjAssignmentCostRateTable;
                // Task assignment units map to the assignment's own units field, which repeats
                // "Assignment" in its name.
                case PjField.pjTaskAssignmentUnits:
                    return PjAssignmentField.pjAssignmentAssignmentUnits;
                // Custom text fields 1 to 30 map by number to the assignment text field with the
                // same number. Text31 and above, if passed, will throw.
                case PjField.pjTaskText1:
                    // Worked example for this block: pjTaskText12 matches its case and returns
                    // pjAssignmentText12. Each pair is written out by hand rather than computed
                    // from an offset between the two enums. The mapping therefore does not depend
                    // on the numeric values of the two enums lining up, and adding a text number
                    // means adding both the case and its return.
                    return PjAssignmentField.pjAssignmentText1;
                case PjField.pjTaskText2:
                    return PjAssignmentField.pjAssignmentText2;
                case PjField.pjTaskText3:
                    return PjAssignmentField.pjAssignmentText3;
                case PjField.pjTaskText4:
                    return PjAssignmentField.pjAssignmentText4;
                case PjField.pjTaskText5:
                    return PjAssignmentField.pjAssignmentText5;
                case PjField.pjTaskText6:
                    return PjAssignmentField.pjAssignmentText6;
                case PjField.pjTaskText7:
                    return PjAssignmentField.pjAssignmentText7;
                case PjField.pjTaskText8:
                    return PjAssignmentField.pjAssignmentText8;
                case PjField.pjTaskText9:
                    return PjAssignmentField.pjAssignmentText9;
                case PjField.pjTaskText10:
                    return PjAssignmentField.pjAssignmentText10;
                case PjField.pjTaskText11:
                    return PjAssignmentField.pjAssignmentText11;
                case PjField.pjTaskText12:
                    return PjAssignmentField.pjAssignmentText12;
                case PjField.pjTaskText13:
                    return PjAssignmentField.pjAssignmentText13;
                case PjField.pjTaskText14:
                    return PjAssignmentField.pjAssignmentText14;
                case PjField.pjTaskText15:
                    return PjAssignmentField.pjAssignmentText15;
                case PjField.pjTaskText16:
                    return PjAssignmentField.pjAssignmentText16;
                case PjField.pjTaskText17:
                    return PjAssignmentField.pjAssignmentText17;
                case PjField.pjTaskText18:
                    return PjAssignmentField.pjAssignmentText18;
                case PjField.pjTaskText19:
                    return PjAssignmentField.pjAssignmentText19;
                case PjField.pjTaskText20:
                    return PjAssignmentField.pjAssignmentText20;
                // Text21 to Text30 continue in the same one-to-one form; pjTaskText25 returns
                // pjAssignmentText25. All thirty text numbers have a case, with none skipped.
                case PjField.pjTaskText21:
                    return PjAssignmentField.pjAssignmentText21;
                case PjField.pjTaskText22:
                    return PjAssignmentField.pjAssignmentText22;
                case PjField.pjTaskText23:
                    return PjAssignmentField.pjAssignmentText23;
                case PjField.pjTaskText24:
                    return PjAssignmentField.pjAssignmentText24;
                case PjField.pjTaskText25:
                    return PjAssignmentField.pjAssignmentText25;
                case PjField.pjTaskText26:
                    return PjAssignmentField.pjAssignmentText26;
                case PjField.pjTaskText27:
                    return PjAssignmentField.pjAssignmentText27;
                case PjField.pjTaskText28:
                    return PjAssignmentField.pjAssignmentText28;
                case PjField.pjTaskText29:
                    return PjAssignmentField.pjAssignmentText29;
                case PjField.pjTaskText30:
                    return PjAssignmentField.pjAssignmentText30;
                // Custom start, finish, duration, cost and date fields 1 to 10, and number and
                // flag fields 1 to 20, map by matching number. Any number outside those ranges
                // throws.
                case PjField.pjTaskStart1:
                    // The custom start fields open the numbered blocks, which use the same
                    // written-out pairing: pjTaskStart3 returns pjAssignmentStart3, and so on up
                    // to 10. Each block lists its members in ascending order only for ease of
                    // reading. The switch matches the exact label, so putting Start10 before
                    // Start1 would change no result.
                    return PjAssignmentField.pjAssignmentStart1;
                case PjField.pjTaskStart2:
                    return PjAssignmentField.pjAssignmentStart2;
                case PjField.pjTaskStart3:
                    return PjAssignmentField.pjAssignmentStart3;
                case PjField.pjTaskStart4:
                    return PjAssignmentField.pjAssignmentStart4;
                case PjField.pjTaskStart5:
                    return PjAssignmentField.pjAssignmentStart5;
                case PjField.pjTaskStart6:
                    return PjAssignmentField.pjAssignmentStart6;
                case PjField.pjTaskStart7:
                    return PjAssignmentField.pjAssignmentStart7;
                case PjField.pjTaskStart8:
                    return PjAssignmentField.pjAssignmentStart8;
                case PjField.pjTaskStart9:
                    return PjAssignmentField.pjAssignmentStart9;
                case PjField.pjTaskStart10:
                    return PjAssignmentField.pjAssignmentStart10;
                // Custom finish fields 1 to 10 pair with the assignment finish field of the same
                // number. A start and finish pair held in Start4 and Finish4 on a task therefore
                // resolves to Start4 and Finish4 on the assignment.
                case PjField.pjTaskFinish1:
                    return PjAssignmentField.pjAssignmentFinish1;
                case PjField.pjTaskFinish2:
                    return PjAssignmentField.pjAssignmentFinish2;
                case PjField.pjTaskFinish3:
                    return PjAssignmentField.pjAssignmentFinish3;
                case PjField.pjTaskFinish4:
                    return PjAssignmentField.pjAssignmentFinish4;
                case PjField.pjTaskFinish5:
                    return PjAssignmentField.pjAssignmentFinish5;
                case PjField.pjTaskFinish6:
                    return PjAssignmentField.pjAssignmentFinish6;
                case PjField.pjTaskFinish7:
                    return PjAssignmentField.pjAssignmentFinish7;
                case PjField.pjTaskFinish8:
                    return PjAssignmentField.pjAssignmentFinish8;
                case PjField.pjTaskFinish9:
                    return PjAssignmentField.pjAssignmentFinish9;
                case PjField.pjTaskFinish10:
                    return PjAssignmentField.pjAssignmentFinish10;
                // Number fields run to 20, twice the length of the start, finish, duration, cost
                // and date blocks. pjTaskNumber15 returns pjAssignmentNumber15. There is no
                // wrap-around and no field shared between numbers: each input has its own output.
                case PjField.pjTaskNumber1:
                    return PjAssignmentField.pjAssignmentNumber1;
                case PjField.pjTaskNumber2:
                    return PjAssignmentField.pjAssignmentNumber2;
                case PjField.pjTaskNumber3:
                    return PjAssignmentField.pjAssignmentNumber3;
                case PjField.pjTaskNumber4:
                    return PjAssignmentField.pjAssignmentNumber4;
                case PjField.pjTaskNumber5:
                    return PjAssignmentField.pjAssignmentNumber5;
                case PjField.pjTaskNumber6:
                    return PjAssignmentField.pjAssignmentNumber6;
                case PjField.pjTaskNumber7:
                    return PjAssignmentField.pjAssignmentNumber7;
                case PjField.pjTaskNumber8:
                    return PjAssignmentField.pjAssignmentNumber8;
                case PjField.pjTaskNumber9:
                    return PjAssignmentField.pjAssignmentNumber9;
                // Number10 and Number11 follow each other with no gap, so every number from 1 to
                // 20 has a case.
                case PjField.pjTaskNumber10:
                    return PjAssignmentField.pjAssignmentNumber10;
                case PjField.pjTaskNumber11:
                    return PjAssignmentField.pjAssignmentNumber11;
                case PjField.pjTaskNumber12:
                    return PjAssignmentField.pjAssignmentNumber12;
                case PjField.pjTaskNumber13:
                    return PjAssignmentField.pjAssignmentNumber13;
                case PjField.pjTaskNumber14:
                    return PjAssignmentField.pjAssignmentNumber14;
                case PjField.pjTaskNumber15:
                    return PjAssignmentField.pjAssignmentNumber15;
                case PjField.pjTaskNumber16:
                    return PjAssignmentField.pjAssignmentNumber16;
                case PjField.pjTaskNumber17:
                    return PjAssignmentField.pjAssignmentNumber17;
                case PjField.pjTaskNumber18:
                    return PjAssignmentField.pjAssignmentNumber18;
                case PjField.pjTaskNumber19:
                    return PjAssignmentField.pjAssignmentNumber19;
                case PjField.pjTaskNumber20:
                    return PjAssignmentField.pjAssignmentNumber20;
                // Custom duration fields 1 to 10 map by number. The method returns only a field
                // identifier and converts no values, so any handling of duration units happens
                // wherever the returned field is read.
                case PjField.pjTaskDuration1:
                    return PjAssignmentField.pjAssignmentDuration1;
                case PjField.pjTaskDuration2:
                    return PjAssignmentField.pjAssignmentDuration2;
                case PjField.pjTaskDuration3:
                    return PjAssignmentField.pjAssignmentDuration3;
                case PjField.pjTaskDuration4:
                    return PjAssignmentField.pjAssignmentDuration4;
                case PjField.pjTaskDuration5:
                    return PjAssignmentField.pjAssignmentDuration5;
                case PjField.pjTaskDuration6:
                    return PjAssignmentField.pjAssignmentDuration6;
                case PjField.pjTaskDuration7:
                    return PjAssignmentField.pjAssignmentDuration7;
                case PjField.pjTaskDuration8:
                    return PjAssignmentField.pjAssignmentDuration8;
                case PjField.pjTaskDuration9:
                    return PjAssignmentField.pjAssignmentDuration9;
                case PjField.pjTaskDuration10:
                    return PjAssignmentField.pjAssignmentDuration10;
                // Custom cost fields 1 to 10 map by number and are separate from the built-in cost
                // fields paired earlier. pjTaskCost1 returns pjAssignmentCost1, not
                // pjAssignmentCost.
                case PjField.pjTaskCost1:
                    return PjAssignmentField.pjAssignmentCost1;
                case PjField.pjTaskCost2:
                    return PjAssignmentField.pjAssignmentCost2;
                case PjField.pjTaskCost3:
                    return PjAssignmentField.pjAssignmentCost3;
                case PjField.pjTaskCost4:
                    return PjAssignmentField.pjAssignmentCost4;
                case PjField.pjTaskCost5:
                    return PjAssignmentField.pjAssignmentCost5;
                case PjField.pjTaskCost6:
                    return PjAssignmentField.pjAssignmentCost6;
                case PjField.pjTaskCost7:
                    return PjAssignmentField.pjAssignmentCost7;
                case PjField.pjTaskCost8:
                    return PjAssignmentField.pjAssignmentCost8;
                case PjField.pjTaskCost9:
                    return PjAssignmentField.pjAssignmentCost9;
                case PjField.pjTaskCost10:
                    return PjAssignmentField.pjAssignmentCost10;
                // Custom date fields 1 to 10 map by number, for example pjTaskDate9 to
                // pjAssignmentDate9.
                case PjField.pjTaskDate1:
                    return PjAssignmentField.pjAssignmentDate1;
                case PjField.pjTaskDate2:
                    return PjAssignmentField.pjAssignmentDate2;
                case PjField.pjTaskDate3:
                    return PjAssignmentField.pjAssignmentDate3;
                case PjField.pjTaskDate4:
                    return PjAssignmentField.pjAssignmentDate4;
                case PjField.pjTaskDate5:
                    return PjAssignmentField.pjAssignmentDate5;
                case PjField.pjTaskDate6:
                    return PjAssignmentField.pjAssignmentDate6;
                case PjField.pjTaskDate7:
                    return PjAssignmentField.pjAssignmentDate7;
                case PjField.pjTaskDate8:
                    return PjAssignmentField.pjAssignmentDate8;
                case PjField.pjTaskDate9:
                    return PjAssignmentField.pjAssignmentDate9;
                case PjField.pjTaskDate10:
                    return PjAssignmentField.pjAssignmentDate10;
                // Flag fields, like number fields, run from 1 to 20 and map by number.
                case PjField.pjTaskFlag1:
                    return PjAssignmentField.pjAssignmentFlag1;
                case PjField.pjTaskFlag2:
                    return PjAssignmentField.pjAssignmentFlag2;
                case PjField.pjTaskFlag3:
                    return PjAssignmentField.pjAssignmentFlag3;
                case PjField.pjTaskFlag4:
                    return PjAssignmentField.pjAssignmentFlag4;
                case PjField.pjTaskFlag5:
                    return PjAssignmentField.pjAssignmentFlag5;
                case PjField.pjTaskFlag6:
                    return PjAssignmentField.pjAssignmentFlag6;
                case PjField.pjTaskFlag7:
                    return PjAssignmentField.pjAssignmentFlag7;
                case PjField.pjTaskFlag8:
                    return PjAssignmentField.pjAssignmentFlag8;
                case PjField.pjTaskFlag9:
                    return PjAssignmentField.pjAssignmentFlag9;
                case PjField.pjTaskFlag10:
                    return PjAssignmentField.pjAssignmentFlag10;
                case PjField.pjTaskFlag11:
                    return PjAssignmentField.pjAssignmentFlag11;
                // All twenty flag numbers have a case, with none skipped. pjTaskFlag20 is the last
                // flag handled, and flag numbers above it have no label.
                case PjField.pjTaskFlag12:
                    return PjAssignmentField.pjAssignmentFlag12;
                case PjField.pjTaskFlag13:
                    return PjAssignmentField.pjAssignmentFlag13;
                case PjField.pjTaskFlag14:
                    return PjAssignmentField.pjAssignmentFlag14;
                case PjField.pjTaskFlag15:
                    return PjAssignmentField.pjAssignmentFlag15;
                case PjField.pjTaskFlag16:
                    return PjAssignmentField.pjAssignmentFlag16;
                case PjField.pjTaskFlag17:
                    return PjAssignmentField.pjAssignmentFlag17;
                case PjField.pjTaskFlag18:
                    return PjAssignmentField.pjAssignmentFlag18;
                case PjField.pjTaskFlag19:
                    return PjAssignmentField.pjAssignmentFlag19;
                case PjField.pjTaskFlag20:
                    return PjAssignmentField.pjAssignmentFlag20;
                // Linked fields and the overallocated indicator pair by name with their assignment
                // counterparts.
                case PjField.pjTaskLinkedFields:
                    return PjAssignmentField.pjAssignmentLinkedFields;
                case PjField.pjTaskOverallocated:
                    return PjAssignmentField.pjAssignmentOverallocated;
                // The task summary flag maps to the assignment's summary-task name field. Callers
                // reading this field should expect a name at assignment level rather than the
                // task's flag value.
                case PjField.pjTaskSummary:
                    return PjAssignmentField.pjAssignmentTaskSummaryName;
                // The task leveling delay maps to the assignment leveling delay. The separate
                // assignment delay field is used only for pjTaskAssignmentDelay above.
                case PjField.pjTaskLevelDelay:
                    return PjAssignmentField.pjAssignmentLevelingDelay;
                // These cases cover the unnumbered baseline start and finish. Together with
                // pjTaskBaselineWork and pjTaskBaselineCost in the earlier blocks, the unnumbered
                // baseline has all four of work, cost, start and finish.
                case PjField.pjTaskBaselineStart:
                    return PjAssignmentField.pjAssignmentBaselineStart;
                case PjField.pjTaskBaselineFinish:
                    return PjAssignmentField.pjAssignmentBaselineFinish;
                // The hyperlink field and its parts map one-to-one. The assignment's HREF member
                // is in upper case, unlike the task's Href.
                case PjField.pjTaskHyperlink:
                    return PjAssignmentField.pjAssignmentHyperlink;
                // The hyperlink parts (address, sub-address, href and screen tip) each map to the
                // matching part on the assignment. A caller asking only for the address of a task
                // hyperlink column gets pjAssignmentHyperlinkAddress rather than the whole
                // hyperlink field.
                case PjField.pjTaskHyperlinkAddress:
                    return PjAssignmentField.pjAssignmentHyperlinkAddress;
                case PjField.pjTaskHyperlinkSubAddress:
                    return PjAssignmentField.pjAssignmentHyperlinkSubAddress;
                case PjField.pjTaskHyperlinkHref:
                    return PjAssignmentField.pjAssignmentHyperlinkHREF;
                case PjField.pjTaskHyperlinkScreenTip:
                    return PjAssignmentField.pjAssignmentHyperlinkScreenTip;
                // The index field maps by name to pjAssignmentIndex.
                case PjField.pjTaskIndex:
                    return PjAssignmentField.pjAssignmentIndex;
                // Both pjTaskCV and pjTaskCostVariance have mappings, each to its own assignment
                // field (CV and CostVariance). The two are kept apart rather than merged into one.
                case PjField.pjTaskCV:
                    return PjAssignmentField.pjAssignmentCV;
                // Work, start and finish variance map by name. With CV above and VAC just below,
                // these make up the variance fields handled here, and each returns its own
                // assignment field.
                case PjField.pjTaskWorkVariance:
                    return PjAssignmentField.pjAssignmentWorkVariance;
                case PjField.pjTaskStartVariance:
                    return PjAssignmentField.pjAssignmentStartVariance;
                case PjField.pjTaskFinishVariance:
                    return PjAssignmentField.pjAssignmentFinishVariance;
                // VAC and WBS pair by name; pjTaskWBS returns pjAssignmentWBS.
                case PjField.pjTaskVAC:
                    return PjAssignmentField.pjAssignmentVAC;
                case PjField.pjTaskWBS:
                    return PjAssignmentField.pjAssignmentWBS;
                // The task outline number maps to the assignment field holding the owning task's
                // outline number. The WBS mapping above is separate.
                case PjField.pjTaskOutlineNumber:
                    return PjAssignmentField.pjAssignmentTaskOutlineNumber;
                // Baselines 1 to 10 follow the same pattern for Work, Cost, Start and Finish. A
                // new baseline number needs all four cases, or a partial set will throw for the
                // missing ones.
                case PjField.pjTaskBaseline1Work:
                    // Tracing one case, pjTaskBaseline1Start returns pjAssignmentBaseline1Start.
                    // The four fields of each numbered baseline sit next to each other in Work,
                    // Cost, Start, Finish order, which makes an incomplete set easy to spot when
                    // reading.
                    return PjAssignmentField.pjAssignmentBaseline1Work;
                case PjField.pjTaskBaseline1Cost:
                    return PjAssignmentField.pjAssignmentBaseline1Cost;
                case PjField.pjTaskBaseline1Start:
                    return PjAssignmentField.pjAssignmentBaseline1Start;
                case PjField.pjTaskBaseline1Finish:
                    return PjAssignmentField.pjAssignmentBaseline1Finish;
                case PjField.pjTaskBaseline2Work:
                    return PjAssignmentField.pjAssignmentBaseline2Work;
                case PjField.pjTaskBaseline2Cost:
                    return PjAssignmentField.pjAssignmentBaseline2Cost;
                case PjField.pjTaskBaseline2Start:
                    return PjAssignmentField.pjAssignmentBaseline2Start;
                case PjField.pjTaskBaseline2Finish:
                    return PjAssignmentField.pjAssignmentBaseline2Finish;
                case PjField.pjTaskBaseline3Work:
                    return PjAssignmentField.pjAssignmentBaseline3Work;
                case PjField.pjTaskBaseline3Cost:
                    return PjAssignmentField.pjAssignmentBaseline3Cost;
                case PjField.pjTaskBaseline3Start:
                    return PjAssignmentField.pjAssignmentBaseline3Start;
                case PjField.pjTaskBaseline3Finish:
                    return PjAssignmentField.pjAssignmentBaseline3Finish;
                case PjField.pjTaskBaseline4Work:
                    return PjAssignmentField.pjAssignmentBaseline4Work;
                case PjField.pjTaskBaseline4Cost:
                    return PjAssignmentField.pjAssignmentBaseline4Cost;
                case PjField.pjTaskBaseline4Start:
                    return PjAssignmentField.pjAssignmentBaseline4Start;
                case PjField.pjTaskBaseline4Finish:
                    return PjAssignmentField.pjAssignmentBaseline4Finish;
                case PjField.pjTaskBaseline5Work:
                    return PjAssignmentField.pjAssignmentBaseline5Work;
                case PjField.pjTaskBaseline5Cost:
                    return PjAssignmentField.pjAssignmentBaseline5Cost;
                case PjField.pjTaskBaseline5Start:
                    return PjAssignmentField.pjAssignmentBaseline5Start;
                case PjField.pjTaskBaseline5Finish:
                    return PjAssignmentField.pjAssignmentBaseline5Finish;
                case PjField.pjTaskBaseline6Work:
                    return PjAssignmentField.pjAssignmentBaseline6Work;
                case PjField.pjTaskBaseline6Cost:
                    return PjAssignmentField.pjAssignmentBaseline6Cost;
                case PjField.pjTaskBaseline6Start:
                    return PjAssignmentField.pjAssignmentBaseline6Start;
                case PjField.pjTaskBaseline6Finish:
                    return PjAssignmentField.pjAssignmentBaseline6Finish;
                case PjField.pjTaskBaseline7Work:
                    return PjAssignmentField.pjAssignmentBaseline7Work;
                case PjField.pjTaskBaseline7Cost:
                    return PjAssignmentField.pjAssignmentBaseline7Cost;
                case PjField.pjTaskBaseline7Start:
                    return PjAssignmentField.pjAssignmentBaseline7Start;
                case PjField.pjTaskBaseline7Finish:
                    return PjAssignmentField.pjAssignmentBaseline7Finish;
                case PjField.pjTaskBaseline8Work:
                    return PjAssignmentField.pjAssignmentBaseline8Work;
                case PjField.pjTaskBaseline8Cost:
                    return PjAssignmentField.pjAssignmentBaseline8Cost;
                case PjField.pjTaskBaseline8Start:
                    return PjAssignmentField.pjAssignmentBaseline8Start;
                case PjField.pjTaskBaseline8Finish:
                    return PjAssignmentField.pjAssignmentBaseline8Finish;
                case PjField.pjTaskBaseline9Work:
                    return PjAssignmentField.pjAssignmentBaseline9Work;
                case PjField.pjTaskBaseline9Cost:
                    return PjAssignmentField.pjAssignmentBaseline9Cost;
                case PjField.pjTaskBaseline9Start:
                    return PjAssignmentField.pjAssignmentBaseline9Start;
                case PjField.pjTaskBaseline9Finish:
                    return PjAssignmentField.pjAssignmentBaseline9Finish;
                // Baseline 10 is the highest numbered baseline with cases. Its four fields close
                // the block in the same order as the lower numbers.
                case PjField.pjTaskBaseline10Work:
                    return PjAssignmentField.pjAssignmentBaseline10Work;
                case PjField.pjTaskBaseline10Cost:
                    return PjAssignmentField.pjAssignmentBaseline10Cost;
                case PjField.pjTaskBaseline10Start:
                    return PjAssignmentField.pjAssignmentBaseline10Start;
                case PjField.pjTaskBaseline10Finish:
                    return PjAssignmentField.pjAssignmentBaseline10Finish;
                // The input here is matched by the raw-valued TaskOwnerField constant, not by a
                // named member. The switch compares values, so changing that number changes which
                // field maps to the owner field. C# rejects duplicate case labels at compile time,
                // so this number must not equal any other label's value.
                case TaskOwnerField:
                    return PjAssignmentField.pjAssignmentOwner;
                // Resource type maps by name to the assignment's resource type field.
                case PjField.pjTaskResourceType:
                    return PjAssignmentField.pjAssignmentResourceType;
                // The protected actual work field maps by name. Its overtime counterpart follows
                // with a shortened assignment name.
                case PjField.pjTaskActualWorkProtected:
                    return PjAssignmentField.pjAssignmentActualWorkProtected;
                // The assignment field name is abbreviated ("Ovt"). Only the spelling differs;
                // this is the counterpart of the protected actual overtime work field.
                case PjField.pjTaskActualOvertimeWorkProtected:
                    return PjAssignmentField.pjAssignmentActualOvtWorkProtected;
                // Creation date and GUID map by name. pjTaskGuid returns pjAssignmentGuid, while
                // pjResourceGuid further down returns pjAssignmentResourceGuid, so the two GUID
                // inputs give two different assignment fields.
                case PjField.pjTaskCreated:
                    return PjAssignmentField.pjAssignmentCreated;
                case PjField.pjTaskGuid:
                    return PjAssignmentField.pjAssignmentGuid;
                // Budget work and cost fields, including the budget fields of baselines 0 to 10,
                // map to the matching assignment budget fields in pairs.
                case PjField.pjTaskBudgetWork:
                    // Tracing one pair, pjTaskBaseline4BudgetCost returns
                    // pjAssignmentBaseline4BudgetCost. Work and cost alternate for every baseline,
                    // the unnumbered one included, so each baseline from 0 to 10 has exactly two
                    // budget cases.
                    return PjAssignmentField.pjAssignmentBudgetWork;
                case PjField.pjTaskBudgetCost:
                    return PjAssignmentField.pjAssignmentBudgetCost;
                case PjField.pjTaskBaselineBudgetWork:
                    return PjAssignmentField.pjAssignmentBaselineBudgetWork;
                case PjField.pjTaskBaselineBudgetCost:
                    return PjAssignmentField.pjAssignmentBaselineBudgetCost;
                case PjField.pjTaskBaseline1BudgetWork:
                    return PjAssignmentField.pjAssignmentBaseline1BudgetWork;
                case PjField.pjTaskBaseline1BudgetCost:
                    return PjAssignmentField.pjAssignmentBaseline1BudgetCost;
                case PjField.pjTaskBaseline2BudgetWork:
                    return PjAssignmentField.pjAssignmentBaseline2BudgetWork;
                case PjField.pjTaskBaseline2BudgetCost:
                    return PjAssignmentField.pjAssignmentBaseline2BudgetCost;
                case PjField.pjTaskBaseline3BudgetWork:
                    return PjAssignmentField.pjAssignmentBaseline3BudgetWork;
                case PjField.pjTaskBaseline3BudgetCost:
                    return PjAssignmentField.pjAssignmentBaseline3BudgetCost;
                case PjField.pjTaskBaseline4BudgetWork:
                    return PjAssignmentField.pjAssignmentBaseline4BudgetWork;
                case PjField.pjTaskBaseline4BudgetCost:
                    return PjAssignmentField.pjAssignmentBaseline4BudgetCost;
                case PjField.pjTaskBaseline5BudgetWork:
                    return PjAssignmentField.pjAssignmentBaseline5BudgetWork;
                case PjField.pjTaskBaseline5BudgetCost:
                    return PjAssignmentField.pjAssignmentBaseline5BudgetCost;
                case PjField.pjTaskBaseline6BudgetWork:
                    return PjAssignmentField.pjAssignmentBaseline6BudgetWork;
                case PjField.pjTaskBaseline6BudgetCost:
                    return PjAssignmentField.pjAssignmentBaseline6BudgetCost;
                case PjField.pjTaskBaseline7BudgetWork:
                    return PjAssignmentField.pjAssignmentBaseline7BudgetWork;
                case PjField.pjTaskBaseline7BudgetCost:
                    return PjAssignmentField.pjAssignmentBaseline7BudgetCost;
                case PjField.pjTaskBaseline8BudgetWork:
                    return PjAssignmentField.pjAssignmentBaseline8BudgetWork;
                case PjField.pjTaskBaseline8BudgetCost:
                    return PjAssignmentField.pjAssignmentBaseline8BudgetCost;
                case PjField.pjTaskBaseline9BudgetWork:
                    return PjAssignmentField.pjAssignmentBaseline9BudgetWork;
                case PjField.pjTaskBaseline9BudgetCost:
                    return PjAssignmentField.pjAssignmentBaseline9BudgetCost;
                // Baseline 10's budget pair closes the budget block. The next case turns from task
                // inputs to resource inputs.
                case PjField.pjTaskBaseline10BudgetWork:
                    return PjAssignmentField.pjAssignmentBaseline10BudgetWork;
                case PjField.pjTaskBaseline10BudgetCost:
                    return PjAssignmentField.pjAssignmentBaseline10BudgetCost;
                // The cases from here on take resource-level fields as input. They map to
                // assignment fields that carry the assigned resource's value.
                case PjField.pjResourceGuid:
                    // pjResourceGuid returns the assignment's copy of the resource GUID, not
                    // pjAssignmentGuid, which is reached only from pjTaskGuid.
                    return PjAssignmentField.pjAssignmentResourceGuid;
                // Enterprise resource outline codes 1 to 29 map one-to-one to the assignment's
                // enterprise resource outline code fields with the same number.
                case PjField.pjResourceEnterpriseOutlineCode1:
                    // Example: pjResourceEnterpriseOutlineCode7 returns
                    // pjAssignmentEnterpriseResourceOutlineCode7. The output names add Resource
                    // after Enterprise while the input names do not, so searching for an input
                    // name will not find its output member. All twenty-nine numbers have a case.
                    return PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode1;
                case PjField.pjResourceEnterpriseOutlineCode2:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode2;
                case PjField.pjResourceEnterpriseOutlineCode3:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode3;
                case PjField.pjResourceEnterpriseOutlineCode4:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode4;
                case PjField.pjResourceEnterpriseOutlineCode5:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode5;
                case PjField.pjResourceEnterpriseOutlineCode6:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode6;
                case PjField.pjResourceEnterpriseOutlineCode7:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode7;
                case PjField.pjResourceEnterpriseOutlineCode8:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode8;
                case PjField.pjResourceEnterpriseOutlineCode9:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode9;
                case PjField.pjResourceEnterpriseOutlineCode10:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode10;
                case PjField.pjResourceEnterpriseOutlineCode11:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode11;
                case PjField.pjResourceEnterpriseOutlineCode12:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode12;
                case PjField.pjResourceEnterpriseOutlineCode13:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode13;
                case PjField.pjResourceEnterpriseOutlineCode14:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode14;
                case PjField.pjResourceEnterpriseOutlineCode15:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode15;
                case PjField.pjResourceEnterpriseOutlineCode16:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode16;
                case PjField.pjResourceEnterpriseOutlineCode17:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode17;
                case PjField.pjResourceEnterpriseOutlineCode18:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode18;
                case PjField.pjResourceEnterpriseOutlineCode19:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode19;
                case PjField.pjResourceEnterpriseOutlineCode20:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode20;
                case PjField.pjResourceEnterpriseOutlineCode21:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode21;
                case PjField.pjResourceEnterpriseOutlineCode22:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode22;
                case PjField.pjResourceEnterpriseOutlineCode23:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode23;
                case PjField.pjResourceEnterpriseOutlineCode24:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode24;
                case PjField.pjResourceEnterpriseOutlineCode25:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode25;
                case PjField.pjResourceEnterpriseOutlineCode26:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode26;
                case PjField.pjResourceEnterpriseOutlineCode27:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode27;
                case PjField.pjResourceEnterpriseOutlineCode28:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode28;
                case PjField.pjResourceEnterpriseOutlineCode29:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode29;
                // The enterprise RBS field also comes from the resource side and gains Resource in
                // its assignment name, becoming pjAssignmentEnterpriseResourceRBS.
                case PjField.pjResourceEnterpriseRBS:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceRBS;
                // pjResourceEnterpriseTeamMember returns pjAssignmentEnterpriseTeamMember. In this
                // group of enterprise resource fields, it is the one assignment name without
                // Resource in it.
                case PjField.pjResourceEnterpriseTeamMember:
                    return PjAssignmentField.pjAssignmentEnterpriseTeamMember;
                // Only enterprise resource multi-value fields 20 to 29 are mapped. Other
                // multi-value numbers have no case and will throw.
                case PjField.pjResourceEnterpriseMultiValue20:
                    // Example: pjResourceEnterpriseMultiValue24 returns
                    // pjAssignmentEnterpriseResourceMultiValue24. As with the outline codes,
                    // Resource is added to the output name.
                    return PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue20;
                case PjField.pjResourceEnterpriseMultiValue21:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue21;
                case PjField.pjResourceEnterpriseMultiValue22:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue22;
                case PjField.pjResourceEnterpriseMultiValue23:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue23;
                case PjField.pjResourceEnterpriseMultiValue24:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue24;
                case PjField.pjResourceEnterpriseMultiValue25:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue25;
                case PjField.pjResourceEnterpriseMultiValue26:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue26;
                case PjField.pjResourceEnterpriseMultiValue27:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue27;
                case PjField.pjResourceEnterpriseMultiValue28:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue28;
                // MultiValue29 is the highest multi-value number with a case.
                case PjField.pjResourceEnterpriseMultiValue29:
                    return PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue29;
                // Only task outline codes 1 to 10 are mapped. Higher outline code numbers reach
                // the default case and throw.
                case PjField.pjTaskOutlineCode1:
                    // From here to the end of the block, the task outline code fields return the
                    // locally declared raw-valued constants instead of named members. Each
                    // output is one greater than the previous one, matching the order of
                    // OutlineCode1 to OutlineCode10. If these values are edited, that one-to-one
                    // order must be kept, or outline codes will be read from or written to the
                    // wrong assignment field.
                    return AssignmentEnterpriseTaskOutlineCode1;
                // Outline codes 2 to 10 follow the pattern set by code 1, each returning the
                // constant whose number matches the input's number. For example,
                // pjTaskOutlineCode5 returns AssignmentEnterpriseTaskOutlineCode5.
                case PjField.pjTaskOutlineCode2:
                    return AssignmentEnterpriseTaskOutlineCode2;
                case PjField.pjTaskOutlineCode3:
                    return AssignmentEnterpriseTaskOutlineCode3;
                case PjField.pjTaskOutlineCode4:
                    return AssignmentEnterpriseTaskOutlineCode4;
                case PjField.pjTaskOutlineCode5:
                    return AssignmentEnterpriseTaskOutlineCode5;
                case PjField.pjTaskOutlineCode6:
                    return AssignmentEnterpriseTaskOutlineCode6;
                case PjField.pjTaskOutlineCode7:
                    return AssignmentEnterpriseTaskOutlineCode7;
                case PjField.pjTaskOutlineCode8:
                    return AssignmentEnterpriseTaskOutlineCode8;
                case PjField.pjTaskOutlineCode9:
                    return AssignmentEnterpriseTaskOutlineCode9;
                // pjTaskOutlineCode10 is the last case before the default label. It returns
                // AssignmentEnterpriseTaskOutlineCode10, the last constant in the ascending run.
                case PjField.pjTaskOutlineCode10:
                    return AssignmentEnterpriseTaskOutlineCode10;
            // Reaching this label is the only way the method fails. Inputs with no case, such as
            // pjTaskOutlineCode11 or pjResourceEnterpriseMultiValue19, end here and produce no
            // assignment field. Every case above returns, so control never drops into this label
            // from a matched case.
            default:
                // Any input without a case lands here. This includes valid task or resource fields
                // with no assignment counterpart, and integers cast to PjField that match no
                // member. The exception carries the parameter name and the rejected value, so
                // callers can report which field failed. Nothing is returned in this case, so
                // callers that accept arbitrary fields must catch this exception or check the
                // field first.
                throw new ArgumentOutOfRangeException(nameof(field), field, "Unsupported assignment field.");
            }
    }
}
}
