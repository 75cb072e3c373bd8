/*
 * Writes one field of a Microsoft Project assignment from a text value and reports the outcome as
 * a boolean. SetField first calls GetCorrectAssignmentObject with the field exactly as the caller
 * passed it, and only afterwards remaps the field through
 * MSPAssignmentUtilities.GetCorrectedPjAssignmentField. As a result, the object to write to is
 * chosen from the original field, while the switch runs on the remapped one. Each case converts
 * the text in one of four ways: int.Parse for ID and number fields,
 * MSPFieldHelper.ParseFlagFieldValue for flag fields, a fixed word list for the contour and
 * request-type enums, or no conversion at all.
 */
using System;
using MSProjectUtilities.Utilities;
using Microsoft.Office.Interop.MSProject;
using Exception = System.Exception;

namespace MSProjectUtilities.Extensions
{
    public static partial class MSPAssignmentExtensions
    {
        /// <summary>
        /// Writes one field of the assignment from text and reports whether the write went through.
        /// It returns true only when a case matched and its assignment completed. It returns false
        /// in three situations: the field has no case here, a named option is not recognised, or
        /// any step throws. Exceptions never reach the caller; they become false, and the exception
        /// detail is not passed on.
        /// </summary>
        public static bool SetField(this Assignment asg, PjAssignmentField field, string value)
        {
            // Get the correct Assignment object
            Assignment a = GetCorrectAssignmentObject(asg, field);

            // Get the corrected assignment field
            field = MSPAssignmentUtilities.GetCorrectedPjAssignmentField(field);

            // Then try to set the field
            try
            {
                // Each case performs exactly one write, so a failure leaves nothing half-written
                // by this method. Case order carries no meaning. A field may appear only once,
                // because duplicate case labels do not compile.
                switch (field)
                {
                    // Generic field properties:
                    case PjAssignmentField.pjAssignmentTaskUniqueID:
                        // int.Parse follows the current culture and throws on null, empty, decimal
                        // or out-of-range text. For example, "2.5" and "2147483648" both throw,
                        // and the catch turns that into false.
                        a.TaskUniqueID = int.Parse(value);
                        // Leaving the switch through this break is what lets control reach the
                        // final return true. A case that returned early instead would report false
                        // even if its write had already gone through.
                        break;

                    // Resource unique IDs follow the same int.Parse path as the task unique ID
                    // above. int.Parse uses the integer number style, so surrounding whitespace
                    // and a leading sign are accepted: " 17 " becomes 17 and "+7" becomes 7.
                    // "1,000" throws because thousands separators are not allowed in that style,
                    // so the method returns false.
                    case PjAssignmentField.pjAssignmentResourceUniqueID:
                        a.ResourceUniqueID = int.Parse(value);
                        break;

                    // The ID is parsed to an int before the property is touched. A parse failure
                    // therefore throws before any write, and the assignment keeps its old TaskID.
                    case PjAssignmentField.pjAssignmentTaskID:
                        a.TaskID = int.Parse(value);
                        break;

                    // Hexadecimal text such as "0x1F" is not accepted by int.Parse in the integer
                    // style. The FormatException goes straight to the catch, and ResourceID is
                    // never set.
                    case PjAssignmentField.pjAssignmentResourceID:
                        a.ResourceID = int.Parse(value);
                        break;

                    // Name fields take the text exactly as given, with no trimming or case change,
                    // so "  Design" is passed on with its leading spaces. Whether the name is
                    // accepted is left to the property, and a throw from it becomes false.
                    case PjAssignmentField.pjAssignmentTaskName:
                        a.TaskName = value;
                        break;

                    // Unlike the int.Parse cases, nothing in this case calls a method on value. A
                    // null value therefore reaches the setter instead of failing early here, and
                    // the outcome depends on how the setter treats it.
                    case PjAssignmentField.pjAssignmentResourceName:
                        a.ResourceName = value;
                        break;

                    case PjAssignmentField.pjAssignmentAssignmentUnits:
                        // Text is handed to the property unchanged, so any conversion happens on
                        // the property's side. If it rejects the value and throws, the method
                        // returns false.
                        a.Units = value;
                        break;

                    // Work is assigned as raw text, so a value such as "16h" or "2d" is not
                    // interpreted here at all. This method checks no units, range or sign, and
                    // only a throw from the setter can turn the write into false.
                    case PjAssignmentField.pjAssignmentWork:
                        a.Work = value;
                        break;

                    // Overtime work follows the same pass-through rule as Work. Because nothing is
                    // parsed first, whether a given string succeeds rests on each setter alone.
                    case PjAssignmentField.pjAssignmentOvertimeWork:
                        a.OvertimeWork = value;
                        break;

                    // Each case touches exactly one property, so setting actual work here makes no
                    // second write to keep remaining or regular work in step.
                    case PjAssignmentField.pjAssignmentActualWork:
                        a.ActualWork = value;
                        break;

                    case PjAssignmentField.pjAssignmentRegularWork:
                        a.RegularWork = value;
                        break;

                    // A caller that needs several work fields changed must call SetField once per
                    // field and check each returned boolean. A false from one call does not undo
                    // the writes made by earlier calls.
                    case PjAssignmentField.pjAssignmentRemainingWork:
                        a.RemainingWork = value;
                        break;

                    // The actual and remaining overtime work fields are written as text, like the
                    // plain work fields above.
                    case PjAssignmentField.pjAssignmentActualOvertimeWork:
                        a.ActualOvertimeWork = value;
                        break;

                    case PjAssignmentField.pjAssignmentRemainingOvertimeWork:
                        a.RemainingOvertimeWork = value;
                        break;

                    // Baseline work goes through unchanged. The numbered baseline work fields
                    // further down, Baseline1Work to Baseline10Work, use the same pass-through
                    // rule.
                    case PjAssignmentField.pjAssignmentBaselineWork:
                        a.BaselineWork = value;
                        break;

                    case PjAssignmentField.pjAssignmentStart:
                        // Dates go in as raw text, so the property reads the text itself. If that
                        // throws, the method returns false.
                        a.Start = value;
                        break;

                    // Finish takes raw text the same way Start does. Each call writes one date, so
                    // setting both Start and Finish takes two calls, and the order in which the
                    // caller makes them is the only order that is applied.
                    case PjAssignmentField.pjAssignmentFinish:
                        a.Finish = value;
                        break;

                    // The empty string gets no special treatment here, unlike in the request-type
                    // case further down. What "" means for ActualStart is left to the setter.
                    case PjAssignmentField.pjAssignmentActualStart:
                        a.ActualStart = value;
                        break;

                    // ActualFinish is written the same way as ActualStart. This method does not
                    // compare the two dates, so a finish earlier than the start is not refused
                    // here.
                    case PjAssignmentField.pjAssignmentActualFinish:
                        a.ActualFinish = value;
                        break;

                    // Delay is written as text without conversion. The int.Parse rules used for
                    // the ID fields do not apply, so "3d" reaches the setter as it is.
                    case PjAssignmentField.pjAssignmentDelay:
                        a.Delay = value;
                        break;

                    // Cost values pass through as text. A string like "1,250.50" is not checked
                    // against the current culture here, as the int.Parse cases are, so any culture
                    // handling happens in the setter.
                    case PjAssignmentField.pjAssignmentCost:
                        a.Cost = value;
                        break;

                    // Actual cost uses the same raw-text write as Cost, and any rejection surfaces
                    // only as an exception turned into false.
                    case PjAssignmentField.pjAssignmentActualCost:
                        a.ActualCost = value;
                        break;

                    // Baseline cost, like baseline work, is a single direct write that changes no
                    // other baseline field.
                    case PjAssignmentField.pjAssignmentBaselineCost:
                        a.BaselineCost = value;
                        break;

                    // This case offers nine named options. Each branch assigns one
                    // PjWorkContourType value and then reaches the shared break, so the case
                    // writes exactly one enum value or none.
                    case PjAssignmentField.pjAssignmentWorkContour:
                        // Matching is case-insensitive but otherwise exact. The word spacing must
                        // match, and leading or trailing spaces are not trimmed. "Back Loaded" is
                        // accepted, while "backloaded" and " flat" are not. A null value throws on
                        // Equals and therefore returns false.
                        if (value.Equals("flat", StringComparison.OrdinalIgnoreCase))
                        {
                            // The comparisons run from top to bottom and stop at the first match.
                            // The nine words all differ even when case is ignored, so their order
                            // does not change the result, only how many comparisons run. For
                            // example, "BELL" fails six checks and matches on the seventh.
                            a.WorkContour = PjWorkContourType.pjFlat;
                        }
                        else if (value.Equals("back loaded", StringComparison.OrdinalIgnoreCase))
                        {
                            // "BACK LOADED" in any casing lands here. A hyphenated "back-loaded"
                            // does not, and it ends up in the final else.
                            a.WorkContour = PjWorkContourType.pjBackLoaded;
                        }
                        else if (value.Equals("front loaded", StringComparison.OrdinalIgnoreCase))
                        {
                            // Front loaded mirrors the back-loaded branch: the two words need a
                            // single space between them, so "front  loaded" with two spaces
                            // returns false.
                            a.WorkContour = PjWorkContourType.pjFrontLoaded;
                        }
                        else if (value.Equals("double peak", StringComparison.OrdinalIgnoreCase))
                        {
                            // Double peak, early peak and late peak each need both of their words.
                            // "peak" on its own matches none of them and ends in the else.
                            a.WorkContour = PjWorkContourType.pjDoublePeak;
                        }
                        else if (value.Equals("early peak", StringComparison.OrdinalIgnoreCase))
                        {
                            a.WorkContour = PjWorkContourType.pjEarlyPeak;
                        }
                        else if (value.Equals("late peak", StringComparison.OrdinalIgnoreCase))
                        {
                            a.WorkContour = PjWorkContourType.pjLatePeak;
                        }
                        else if (value.Equals("bell", StringComparison.OrdinalIgnoreCase))
                        {
                            // Single-word options compare the whole string, so "bells" and
                            // "bell-shaped" fail. OrdinalIgnoreCase compares characters directly
                            // and applies no culture rules, so the result does not change with the
                            // current culture.
                            a.WorkContour = PjWorkContourType.pjBell;
                        }
                        else if (value.Equals("turtle", StringComparison.OrdinalIgnoreCase))
                        {
                            // Turtle is the last single-word option before "contoured". Reaching
                            // the else means all nine comparisons failed.
                            a.WorkContour = PjWorkContourType.pjTurtle;
                        }
                        else if (value.Equals("contoured", StringComparison.OrdinalIgnoreCase))
                        {
                            // The text "contoured" maps to pjContour. No other spelling reaches
                            // this value.
                            a.WorkContour = PjWorkContourType.pjContour;
                        }
                        else
                        {
                            // Unrecognised contour text returns false without touching
                            // WorkContour.
                            return false;
                        }
                        // Only a matched contour reaches this break, because the unmatched path
                        // has already returned false. A true result for this field therefore means
                        // WorkContour was written without an exception.
                        break;

                    // Percent complete is passed as text, so "50%" or "50.5" reaches the setter
                    // unchanged. This case does not use int.Parse, so the whole-number rule of the
                    // Number fields does not apply.
                    case PjAssignmentField.pjAssignmentPercentWorkComplete:
                        a.PercentWorkComplete = value;
                        break;

                    // Notes take the string verbatim, including any line breaks. This method sets
                    // no length limit, so any limit comes from the setter.
                    case PjAssignmentField.pjAssignmentNotes:
                        a.Notes = value;
                        break;

                    // Confirmed is written as raw text rather than through
                    // MSPFieldHelper.ParseFlagFieldValue, so the conversion applied to Flag1 to
                    // Flag20 does not happen for it.
                    case PjAssignmentField.pjAssignmentConfirmed:
                        a.Confirmed = value;
                        break;

                    // ResponsePending is handled like Confirmed: a direct text write with no flag
                    // conversion.
                    case PjAssignmentField.pjAssignmentResponsePending:
                        a.ResponsePending = value;
                        break;

                    // TeamStatusPending likewise skips the flag helper, so the same text can
                    // behave differently here than in a Flag field.
                    case PjAssignmentField.pjAssignmentTeamStatusPending:
                        a.TeamStatusPending = value;
                        break;

                    // The cost rate table is set from the text as given. This method does not map
                    // letters or numbers to a table, so callers must send whatever form the setter
                    // accepts.
                    case PjAssignmentField.pjAssignmentCostRateTable:
                        a.CostRateTable = value;
                        break;

                    // Custom text fields are the simplest cases, because the value is stored as
                    // given. A throw can still come from the setter, and it is reported as false
                    // like any other failure.
                    case PjAssignmentField.pjAssignmentText1:
                        a.Text1 = value;
                        break;

                    // Text2 to Text10 repeat the same direct write, one field per case.
                    case PjAssignmentField.pjAssignmentText2:
                        a.Text2 = value;
                        break;

                    case PjAssignmentField.pjAssignmentText3:
                        a.Text3 = value;
                        break;

                    case PjAssignmentField.pjAssignmentText4:
                        a.Text4 = value;
                        break;

                    case PjAssignmentField.pjAssignmentText5:
                        a.Text5 = value;
                        break;

                    case PjAssignmentField.pjAssignmentText6:
                        a.Text6 = value;
                        break;

                    case PjAssignmentField.pjAssignmentText7:
                        a.Text7 = value;
                        break;

                    case PjAssignmentField.pjAssignmentText8:
                        a.Text8 = value;
                        break;

                    case PjAssignmentField.pjAssignmentText9:
                        a.Text9 = value;
                        break;

                    case PjAssignmentField.pjAssignmentText10:
                        a.Text10 = value;
                        break;

                    // The custom start dates Start1 to Start5 take raw text, exactly like the
                    // built-in Start field, so any date format rules are the setter's.
                    case PjAssignmentField.pjAssignmentStart1:
                        a.Start1 = value;
                        break;

                    case PjAssignmentField.pjAssignmentStart2:
                        a.Start2 = value;
                        break;

                    case PjAssignmentField.pjAssignmentStart3:
                        a.Start3 = value;
                        break;

                    case PjAssignmentField.pjAssignmentStart4:
                        a.Start4 = value;
                        break;

                    case PjAssignmentField.pjAssignmentStart5:
                        a.Start5 = value;
                        break;

                    // The custom finish dates follow the same rule. This method never compares a
                    // custom start with its finish, so no pairing between them is checked.
                    case PjAssignmentField.pjAssignmentFinish1:
                        a.Finish1 = value;
                        break;

                    case PjAssignmentField.pjAssignmentFinish2:
                        a.Finish2 = value;
                        break;

                    case PjAssignmentField.pjAssignmentFinish3:
                        a.Finish3 = value;
                        break;

                    case PjAssignmentField.pjAssignmentFinish4:
                        a.Finish4 = value;
                        break;

                    case PjAssignmentField.pjAssignmentFinish5:
                        a.Finish5 = value;
                        break;

                    case PjAssignmentField.pjAssignmentNumber1:
                        // The same int.Parse rule applies here as for the ID fields. Only whole
                        // numbers within the int range are accepted, so "3.75" returns false.
                        a.Number1 = int.Parse(value);
                        break;

                    // Number2 to Number5 reuse int.Parse. "-0" parses to 0 and "007" parses to 7,
                    // so a sign on zero and leading zeros are accepted without complaint.
                    case PjAssignmentField.pjAssignmentNumber2:
                        a.Number2 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentNumber3:
                        a.Number3 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentNumber4:
                        a.Number4 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentNumber5:
                        a.Number5 = int.Parse(value);
                        break;

                    // Custom durations go in as text and are not parsed here. This sets them apart
                    // from the custom numbers just above, which must be whole integers.
                    case PjAssignmentField.pjAssignmentDuration1:
                        a.Duration1 = value;
                        break;

                    case PjAssignmentField.pjAssignmentDuration2:
                        a.Duration2 = value;
                        break;

                    case PjAssignmentField.pjAssignmentDuration3:
                        a.Duration3 = value;
                        break;

                    // Cost1 to Cost3 are passed through. A decimal amount can reach the setter
                    // here, whereas the same text would fail int.Parse in a Number case.
                    case PjAssignmentField.pjAssignmentCost1:
                        a.Cost1 = value;
                        break;

                    case PjAssignmentField.pjAssignmentCost2:
                        a.Cost2 = value;
                        break;

                    case PjAssignmentField.pjAssignmentCost3:
                        a.Cost3 = value;
                        break;

                    // Flag10 appears before Flag1. Because the switch matches by value, the
                    // position of a case has no effect.
                    case PjAssignmentField.pjAssignmentFlag10:
                        // Every flag field sends its text through
                        // MSPFieldHelper.ParseFlagFieldValue before the write, so flags accept
                        // only the forms that helper handles. Anything the helper throws lands in
                        // the catch and gives false.
                        a.Flag10 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentFlag1:
                        // The helper runs before the property is set. If the helper throws, the
                        // setter never runs and Flag1 keeps its old value.
                        a.Flag1 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentFlag2:
                        a.Flag2 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentFlag3:
                        a.Flag3 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentFlag4:
                        a.Flag4 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentFlag5:
                        a.Flag5 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentFlag6:
                        a.Flag6 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentFlag7:
                        a.Flag7 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentFlag8:
                        a.Flag8 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentFlag9:
                        a.Flag9 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    // Leveling delay is written as raw text, the same as Delay above.
                    case PjAssignmentField.pjAssignmentLevelingDelay:
                        a.LevelingDelay = value;
                        break;

                    // Baseline start and finish are passed through. The numbered baselines further
                    // down group Work, Cost, Start and Finish under each baseline number.
                    case PjAssignmentField.pjAssignmentBaselineStart:
                        a.BaselineStart = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaselineFinish:
                        a.BaselineFinish = value;
                        break;

                    // The hyperlink parts are separate cases and separate writes: display text,
                    // address, sub-address and HREF. Setting one part does not set the others
                    // here, so building a full link takes several calls.
                    case PjAssignmentField.pjAssignmentHyperlink:
                        a.Hyperlink = value;
                        break;

                    // The address is written on its own. If the caller needs the display text to
                    // match, that takes a separate call with pjAssignmentHyperlink.
                    case PjAssignmentField.pjAssignmentHyperlinkAddress:
                        a.HyperlinkAddress = value;
                        break;

                    // The sub-address is written independently of the address, and no combined
                    // link is built here.
                    case PjAssignmentField.pjAssignmentHyperlinkSubAddress:
                        a.HyperlinkSubAddress = value;
                        break;

                    case PjAssignmentField.pjAssignmentHyperlinkHREF:
                        a.HyperlinkHREF = value;
                        break;

                    // Cost4 to Cost10 sit apart from Cost1 to Cost3 in the switch. The split has
                    // no effect, because case labels are matched by value.
                    case PjAssignmentField.pjAssignmentCost4:
                        a.Cost4 = value;
                        break;

                    case PjAssignmentField.pjAssignmentCost5:
                        a.Cost5 = value;
                        break;

                    case PjAssignmentField.pjAssignmentCost6:
                        a.Cost6 = value;
                        break;

                    case PjAssignmentField.pjAssignmentCost7:
                        a.Cost7 = value;
                        break;

                    case PjAssignmentField.pjAssignmentCost8:
                        a.Cost8 = value;
                        break;

                    case PjAssignmentField.pjAssignmentCost9:
                        a.Cost9 = value;
                        break;

                    case PjAssignmentField.pjAssignmentCost10:
                        a.Cost10 = value;
                        break;

                    // The custom dates Date1 to Date10 are written as text, like the start and
                    // finish fields, with no date parsing in this method.
                    case PjAssignmentField.pjAssignmentDate1:
                        a.Date1 = value;
                        break;

                    case PjAssignmentField.pjAssignmentDate2:
                        a.Date2 = value;
                        break;

                    case PjAssignmentField.pjAssignmentDate3:
                        a.Date3 = value;
                        break;

                    case PjAssignmentField.pjAssignmentDate4:
                        a.Date4 = value;
                        break;

                    case PjAssignmentField.pjAssignmentDate5:
                        a.Date5 = value;
                        break;

                    case PjAssignmentField.pjAssignmentDate6:
                        a.Date6 = value;
                        break;

                    case PjAssignmentField.pjAssignmentDate7:
                        a.Date7 = value;
                        break;

                    case PjAssignmentField.pjAssignmentDate8:
                        a.Date8 = value;
                        break;

                    case PjAssignmentField.pjAssignmentDate9:
                        a.Date9 = value;
                        break;

                    case PjAssignmentField.pjAssignmentDate10:
                        a.Date10 = value;
                        break;

                    // Duration4 to Duration10 continue the custom durations from earlier. Like
                    // Duration1 to Duration3, they are not parsed here.
                    case PjAssignmentField.pjAssignmentDuration4:
                        a.Duration4 = value;
                        break;

                    case PjAssignmentField.pjAssignmentDuration5:
                        a.Duration5 = value;
                        break;

                    case PjAssignmentField.pjAssignmentDuration6:
                        a.Duration6 = value;
                        break;

                    case PjAssignmentField.pjAssignmentDuration7:
                        a.Duration7 = value;
                        break;

                    case PjAssignmentField.pjAssignmentDuration8:
                        a.Duration8 = value;
                        break;

                    case PjAssignmentField.pjAssignmentDuration9:
                        a.Duration9 = value;
                        break;

                    case PjAssignmentField.pjAssignmentDuration10:
                        a.Duration10 = value;
                        break;

                    // Finish6 to Finish10 extend the custom finishes. Start6 to Start10 appear
                    // later in the switch, after the numbers.
                    case PjAssignmentField.pjAssignmentFinish6:
                        a.Finish6 = value;
                        break;

                    case PjAssignmentField.pjAssignmentFinish7:
                        a.Finish7 = value;
                        break;

                    case PjAssignmentField.pjAssignmentFinish8:
                        a.Finish8 = value;
                        break;

                    case PjAssignmentField.pjAssignmentFinish9:
                        a.Finish9 = value;
                        break;

                    case PjAssignmentField.pjAssignmentFinish10:
                        a.Finish10 = value;
                        break;

                    // Flag11 to Flag20 use the same flag helper as Flag1 to Flag10, so the two
                    // groups accept the same text.
                    case PjAssignmentField.pjAssignmentFlag11:
                        a.Flag11 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentFlag12:
                        a.Flag12 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentFlag13:
                        a.Flag13 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentFlag14:
                        a.Flag14 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentFlag15:
                        a.Flag15 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentFlag16:
                        a.Flag16 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentFlag17:
                        a.Flag17 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentFlag18:
                        a.Flag18 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentFlag19:
                        a.Flag19 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentFlag20:
                        a.Flag20 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    // Number6 to Number20 keep the int.Parse rule, so none of the twenty custom
                    // numbers can receive a fractional value through this method. "1e3" also
                    // fails, because exponent notation is not part of the integer style.
                    case PjAssignmentField.pjAssignmentNumber6:
                        a.Number6 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentNumber7:
                        a.Number7 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentNumber8:
                        a.Number8 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentNumber9:
                        a.Number9 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentNumber10:
                        a.Number10 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentNumber11:
                        a.Number11 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentNumber12:
                        a.Number12 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentNumber13:
                        a.Number13 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentNumber14:
                        a.Number14 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentNumber15:
                        a.Number15 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentNumber16:
                        a.Number16 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentNumber17:
                        a.Number17 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentNumber18:
                        a.Number18 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentNumber19:
                        a.Number19 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentNumber20:
                        a.Number20 = int.Parse(value);
                        break;

                    // Start6 to Start10 finish the ten custom start dates and are written the same
                    // way as Start1 to Start5.
                    case PjAssignmentField.pjAssignmentStart6:
                        a.Start6 = value;
                        break;

                    case PjAssignmentField.pjAssignmentStart7:
                        a.Start7 = value;
                        break;

                    case PjAssignmentField.pjAssignmentStart8:
                        a.Start8 = value;
                        break;

                    case PjAssignmentField.pjAssignmentStart9:
                        a.Start9 = value;
                        break;

                    case PjAssignmentField.pjAssignmentStart10:
                        a.Start10 = value;
                        break;

                    // Text11 to Text30 complete the thirty custom text fields, all of them written
                    // without change.
                    case PjAssignmentField.pjAssignmentText11:
                        a.Text11 = value;
                        break;

                    case PjAssignmentField.pjAssignmentText12:
                        a.Text12 = value;
                        break;

                    case PjAssignmentField.pjAssignmentText13:
                        a.Text13 = value;
                        break;

                    case PjAssignmentField.pjAssignmentText14:
                        a.Text14 = value;
                        break;

                    case PjAssignmentField.pjAssignmentText15:
                        a.Text15 = value;
                        break;

                    case PjAssignmentField.pjAssignmentText16:
                        a.Text16 = value;
                        break;

                    case PjAssignmentField.pjAssignmentText17:
                        a.Text17 = value;
                        break;

                    case PjAssignmentField.pjAssignmentText18:
                        a.Text18 = value;
                        break;

                    case PjAssignmentField.pjAssignmentText19:
                        a.Text19 = value;
                        break;

                    case PjAssignmentField.pjAssignmentText20:
                        a.Text20 = value;
                        break;

                    case PjAssignmentField.pjAssignmentText21:
                        a.Text21 = value;
                        break;

                    case PjAssignmentField.pjAssignmentText22:
                        a.Text22 = value;
                        break;

                    case PjAssignmentField.pjAssignmentText23:
                        a.Text23 = value;
                        break;

                    case PjAssignmentField.pjAssignmentText24:
                        a.Text24 = value;
                        break;

                    case PjAssignmentField.pjAssignmentText25:
                        a.Text25 = value;
                        break;

                    case PjAssignmentField.pjAssignmentText26:
                        a.Text26 = value;
                        break;

                    case PjAssignmentField.pjAssignmentText27:
                        a.Text27 = value;
                        break;

                    case PjAssignmentField.pjAssignmentText28:
                        a.Text28 = value;
                        break;

                    case PjAssignmentField.pjAssignmentText29:
                        a.Text29 = value;
                        break;

                    case PjAssignmentField.pjAssignmentText30:
                        a.Text30 = value;
                        break;

                    // The screen tip is a fifth hyperlink part, written on its own like the other
                    // four.
                    case PjAssignmentField.pjAssignmentHyperlinkScreenTip:
                        a.HyperlinkScreenTip = value;
                        break;

                    // Each numbered baseline from 1 to 10 has four cases: Work, Cost, Start and
                    // Finish. All forty are plain text writes, so the forms a value may take are
                    // set only by the properties.
                    case PjAssignmentField.pjAssignmentBaseline1Work:
                        a.Baseline1Work = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline1Cost:
                        a.Baseline1Cost = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline1Start:
                        a.Baseline1Start = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline1Finish:
                        a.Baseline1Finish = value;
                        break;

                    // Baseline2 repeats the Baseline1 pattern. Writing one baseline number never
                    // touches another.
                    case PjAssignmentField.pjAssignmentBaseline2Work:
                        a.Baseline2Work = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline2Cost:
                        a.Baseline2Cost = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline2Start:
                        a.Baseline2Start = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline2Finish:
                        a.Baseline2Finish = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline3Work:
                        a.Baseline3Work = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline3Cost:
                        a.Baseline3Cost = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline3Start:
                        a.Baseline3Start = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline3Finish:
                        a.Baseline3Finish = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline4Work:
                        a.Baseline4Work = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline4Cost:
                        a.Baseline4Cost = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline4Start:
                        a.Baseline4Start = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline4Finish:
                        a.Baseline4Finish = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline5Work:
                        a.Baseline5Work = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline5Cost:
                        a.Baseline5Cost = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline5Start:
                        a.Baseline5Start = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline5Finish:
                        a.Baseline5Finish = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline6Work:
                        a.Baseline6Work = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline6Cost:
                        a.Baseline6Cost = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline6Start:
                        a.Baseline6Start = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline6Finish:
                        a.Baseline6Finish = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline7Work:
                        a.Baseline7Work = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline7Cost:
                        a.Baseline7Cost = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline7Start:
                        a.Baseline7Start = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline7Finish:
                        a.Baseline7Finish = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline8Work:
                        a.Baseline8Work = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline8Cost:
                        a.Baseline8Cost = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline8Start:
                        a.Baseline8Start = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline8Finish:
                        a.Baseline8Finish = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline9Work:
                        a.Baseline9Work = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline9Cost:
                        a.Baseline9Cost = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline9Start:
                        a.Baseline9Start = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline9Finish:
                        a.Baseline9Finish = value;
                        break;

                    // Baseline10 is the last numbered baseline handled here. The fields without a
                    // number, such as BaselineWork, are handled earlier in the switch.
                    case PjAssignmentField.pjAssignmentBaseline10Work:
                        a.Baseline10Work = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline10Cost:
                        a.Baseline10Cost = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline10Start:
                        a.Baseline10Start = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline10Finish:
                        a.Baseline10Finish = value;
                        break;

                    // The enterprise cost fields mirror the custom cost fields: ten cases, each a
                    // text write with no parsing.
                    case PjAssignmentField.pjAssignmentEnterpriseCost1:
                        a.EnterpriseCost1 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseCost2:
                        a.EnterpriseCost2 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseCost3:
                        a.EnterpriseCost3 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseCost4:
                        a.EnterpriseCost4 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseCost5:
                        a.EnterpriseCost5 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseCost6:
                        a.EnterpriseCost6 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseCost7:
                        a.EnterpriseCost7 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseCost8:
                        a.EnterpriseCost8 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseCost9:
                        a.EnterpriseCost9 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseCost10:
                        a.EnterpriseCost10 = value;
                        break;

                    // The enterprise dates run from 1 to 30, three times as many as the custom
                    // dates, and every one of them passes the text straight through.
                    case PjAssignmentField.pjAssignmentEnterpriseDate1:
                        a.EnterpriseDate1 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDate2:
                        a.EnterpriseDate2 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDate3:
                        a.EnterpriseDate3 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDate4:
                        a.EnterpriseDate4 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDate5:
                        a.EnterpriseDate5 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDate6:
                        a.EnterpriseDate6 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDate7:
                        a.EnterpriseDate7 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDate8:
                        a.EnterpriseDate8 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDate9:
                        a.EnterpriseDate9 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDate10:
                        a.EnterpriseDate10 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDate11:
                        a.EnterpriseDate11 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDate12:
                        a.EnterpriseDate12 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDate13:
                        a.EnterpriseDate13 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDate14:
                        a.EnterpriseDate14 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDate15:
                        a.EnterpriseDate15 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDate16:
                        a.EnterpriseDate16 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDate17:
                        a.EnterpriseDate17 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDate18:
                        a.EnterpriseDate18 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDate19:
                        a.EnterpriseDate19 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDate20:
                        a.EnterpriseDate20 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDate21:
                        a.EnterpriseDate21 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDate22:
                        a.EnterpriseDate22 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDate23:
                        a.EnterpriseDate23 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDate24:
                        a.EnterpriseDate24 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDate25:
                        a.EnterpriseDate25 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDate26:
                        a.EnterpriseDate26 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDate27:
                        a.EnterpriseDate27 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDate28:
                        a.EnterpriseDate28 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDate29:
                        a.EnterpriseDate29 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDate30:
                        a.EnterpriseDate30 = value;
                        break;

                    // The ten enterprise durations are direct text writes, matching the custom
                    // durations.
                    case PjAssignmentField.pjAssignmentEnterpriseDuration1:
                        a.EnterpriseDuration1 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDuration2:
                        a.EnterpriseDuration2 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDuration3:
                        a.EnterpriseDuration3 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDuration4:
                        a.EnterpriseDuration4 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDuration5:
                        a.EnterpriseDuration5 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDuration6:
                        a.EnterpriseDuration6 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDuration7:
                        a.EnterpriseDuration7 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDuration8:
                        a.EnterpriseDuration8 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDuration9:
                        a.EnterpriseDuration9 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseDuration10:
                        a.EnterpriseDuration10 = value;
                        break;

                    // Enterprise flags go through the same helper as the ordinary flags, so both
                    // accept the same text forms. There are twenty cases, from EnterpriseFlag1 to
                    // EnterpriseFlag20.
                    case PjAssignmentField.pjAssignmentEnterpriseFlag1:
                        a.EnterpriseFlag1 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseFlag2:
                        a.EnterpriseFlag2 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseFlag3:
                        a.EnterpriseFlag3 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseFlag4:
                        a.EnterpriseFlag4 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseFlag5:
                        a.EnterpriseFlag5 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseFlag6:
                        a.EnterpriseFlag6 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseFlag7:
                        a.EnterpriseFlag7 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseFlag8:
                        a.EnterpriseFlag8 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseFlag9:
                        a.EnterpriseFlag9 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseFlag10:
                        a.EnterpriseFlag10 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseFlag11:
                        a.EnterpriseFlag11 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseFlag12:
                        a.EnterpriseFlag12 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseFlag13:
                        a.EnterpriseFlag13 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseFlag14:
                        a.EnterpriseFlag14 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseFlag15:
                        a.EnterpriseFlag15 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseFlag16:
                        a.EnterpriseFlag16 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseFlag17:
                        a.EnterpriseFlag17 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseFlag18:
                        a.EnterpriseFlag18 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseFlag19:
                        a.EnterpriseFlag19 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseFlag20:
                        a.EnterpriseFlag20 = MSPFieldHelper.ParseFlagFieldValue(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber1:
                        // Enterprise numbers go through int.Parse as well, so any decimal or
                        // overflowing text returns false.
                        a.EnterpriseNumber1 = int.Parse(value);
                        break;

                    // EnterpriseNumber2 to EnterpriseNumber40 use int.Parse as well. "-2147483648"
                    // is the lowest value accepted, and "-2147483649" throws OverflowException and
                    // gives false.
                    case PjAssignmentField.pjAssignmentEnterpriseNumber2:
                        a.EnterpriseNumber2 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber3:
                        a.EnterpriseNumber3 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber4:
                        a.EnterpriseNumber4 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber5:
                        a.EnterpriseNumber5 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber6:
                        a.EnterpriseNumber6 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber7:
                        a.EnterpriseNumber7 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber8:
                        a.EnterpriseNumber8 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber9:
                        a.EnterpriseNumber9 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber10:
                        a.EnterpriseNumber10 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber11:
                        a.EnterpriseNumber11 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber12:
                        a.EnterpriseNumber12 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber13:
                        a.EnterpriseNumber13 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber14:
                        a.EnterpriseNumber14 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber15:
                        a.EnterpriseNumber15 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber16:
                        a.EnterpriseNumber16 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber17:
                        a.EnterpriseNumber17 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber18:
                        a.EnterpriseNumber18 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber19:
                        a.EnterpriseNumber19 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber20:
                        a.EnterpriseNumber20 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber21:
                        a.EnterpriseNumber21 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber22:
                        a.EnterpriseNumber22 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber23:
                        a.EnterpriseNumber23 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber24:
                        a.EnterpriseNumber24 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber25:
                        a.EnterpriseNumber25 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber26:
                        a.EnterpriseNumber26 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber27:
                        a.EnterpriseNumber27 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber28:
                        a.EnterpriseNumber28 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber29:
                        a.EnterpriseNumber29 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber30:
                        a.EnterpriseNumber30 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber31:
                        a.EnterpriseNumber31 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber32:
                        a.EnterpriseNumber32 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber33:
                        a.EnterpriseNumber33 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber34:
                        a.EnterpriseNumber34 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber35:
                        a.EnterpriseNumber35 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber36:
                        a.EnterpriseNumber36 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber37:
                        a.EnterpriseNumber37 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber38:
                        a.EnterpriseNumber38 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber39:
                        a.EnterpriseNumber39 = int.Parse(value);
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseNumber40:
                        a.EnterpriseNumber40 = int.Parse(value);
                        break;

                    // The forty enterprise text fields follow, each a direct write of the string.
                    case PjAssignmentField.pjAssignmentEnterpriseText1:
                        a.EnterpriseText1 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText2:
                        a.EnterpriseText2 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText3:
                        a.EnterpriseText3 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText4:
                        a.EnterpriseText4 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText5:
                        a.EnterpriseText5 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText6:
                        a.EnterpriseText6 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText7:
                        a.EnterpriseText7 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText8:
                        a.EnterpriseText8 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText9:
                        a.EnterpriseText9 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText10:
                        a.EnterpriseText10 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText11:
                        a.EnterpriseText11 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText12:
                        a.EnterpriseText12 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText13:
                        a.EnterpriseText13 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText14:
                        a.EnterpriseText14 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText15:
                        a.EnterpriseText15 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText16:
                        a.EnterpriseText16 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText17:
                        a.EnterpriseText17 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText18:
                        a.EnterpriseText18 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText19:
                        a.EnterpriseText19 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText20:
                        a.EnterpriseText20 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText21:
                        a.EnterpriseText21 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText22:
                        a.EnterpriseText22 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText23:
                        a.EnterpriseText23 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText24:
                        a.EnterpriseText24 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText25:
                        a.EnterpriseText25 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText26:
                        a.EnterpriseText26 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText27:
                        a.EnterpriseText27 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText28:
                        a.EnterpriseText28 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText29:
                        a.EnterpriseText29 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText30:
                        a.EnterpriseText30 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText31:
                        a.EnterpriseText31 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText32:
                        a.EnterpriseText32 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText33:
                        a.EnterpriseText33 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText34:
                        a.EnterpriseText34 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText35:
                        a.EnterpriseText35 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText36:
                        a.EnterpriseText36 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText37:
                        a.EnterpriseText37 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText38:
                        a.EnterpriseText38 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText39:
                        a.EnterpriseText39 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseText40:
                        a.EnterpriseText40 = value;
                        break;

                    // Enterprise resource outline codes 1 to 29 are set from the text as it is.
                    // This method does not check the text against any lookup table.
                    case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode1:
                        a.EnterpriseResourceOutlineCode1 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode2:
                        a.EnterpriseResourceOutlineCode2 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode3:
                        a.EnterpriseResourceOutlineCode3 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode4:
                        a.EnterpriseResourceOutlineCode4 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode5:
                        a.EnterpriseResourceOutlineCode5 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode6:
                        a.EnterpriseResourceOutlineCode6 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode7:
                        a.EnterpriseResourceOutlineCode7 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode8:
                        a.EnterpriseResourceOutlineCode8 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode9:
                        a.EnterpriseResourceOutlineCode9 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode10:
                        a.EnterpriseResourceOutlineCode10 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode11:
                        a.EnterpriseResourceOutlineCode11 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode12:
                        a.EnterpriseResourceOutlineCode12 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode13:
                        a.EnterpriseResourceOutlineCode13 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode14:
                        a.EnterpriseResourceOutlineCode14 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode15:
                        a.EnterpriseResourceOutlineCode15 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode16:
                        a.EnterpriseResourceOutlineCode16 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode17:
                        a.EnterpriseResourceOutlineCode17 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode18:
                        a.EnterpriseResourceOutlineCode18 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode19:
                        a.EnterpriseResourceOutlineCode19 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode20:
                        a.EnterpriseResourceOutlineCode20 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode21:
                        a.EnterpriseResourceOutlineCode21 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode22:
                        a.EnterpriseResourceOutlineCode22 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode23:
                        a.EnterpriseResourceOutlineCode23 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode24:
                        a.EnterpriseResourceOutlineCode24 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode25:
                        a.EnterpriseResourceOutlineCode25 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode26:
                        a.EnterpriseResourceOutlineCode26 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode27:
                        a.EnterpriseResourceOutlineCode27 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode28:
                        a.EnterpriseResourceOutlineCode28 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceOutlineCode29:
                        a.EnterpriseResourceOutlineCode29 = value;
                        break;

                    // The EnterpriseResourceRBS value is written as raw text, like the outline
                    // codes above it.
                    case PjAssignmentField.pjAssignmentEnterpriseResourceRBS:
                        a.EnterpriseResourceRBS = value;
                        break;

                    case PjAssignmentField.pjAssignmentResourceRequestType:
                        // Only the exact empty string clears the request type to None. Whitespace
                        // such as " " is not treated as empty and falls through to false. A null
                        // value fails the equality check and then throws on Equals, which also
                        // returns false.
                        if (value == "")
                        {
                            // The empty-string test uses ==, which is a case-sensitive ordinal
                            // comparison, and it runs before any Equals call. Putting it first is
                            // what lets "" succeed, because neither word check below would match
                            // it.
                            a.ResourceRequestType = PjResourceRequestType.pjResourceRequestTypeNone;
                        }
                        else if (value.Equals("request", StringComparison.OrdinalIgnoreCase))
                        {
                            // The checks run in order: empty, then request, then demand. A value
                            // of "Request" matches here and never reaches the demand check.
                            a.ResourceRequestType = PjResourceRequestType.pjResourceRequestTypeRequest;
                        }
                        else if (value.Equals("demand", StringComparison.OrdinalIgnoreCase))
                        {
                            // Casing is ignored, so "Demand" and "DEMAND" both select the demand
                            // type.
                            a.ResourceRequestType = PjResourceRequestType.pjResourceRequestTypeDemand;
                        }
                        else
                        {
                            // Text other than empty, "request" or "demand" (case-insensitive)
                            // returns false, and the request type is left unchanged.
                            return false;
                        }
                        // Reaching this break means one of the three request types was written.
                        break;

                    // The multi-value enterprise resource fields 20 to 29 each take a single
                    // string. This method does not split it, so any list format inside it is left
                    // to the setter.
                    case PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue20:
                        a.EnterpriseResourceMultiValue20 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue21:
                        a.EnterpriseResourceMultiValue21 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue22:
                        a.EnterpriseResourceMultiValue22 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue23:
                        a.EnterpriseResourceMultiValue23 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue24:
                        a.EnterpriseResourceMultiValue24 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue25:
                        a.EnterpriseResourceMultiValue25 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue26:
                        a.EnterpriseResourceMultiValue26 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue27:
                        a.EnterpriseResourceMultiValue27 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue28:
                        a.EnterpriseResourceMultiValue28 = value;
                        break;

                    case PjAssignmentField.pjAssignmentEnterpriseResourceMultiValue29:
                        a.EnterpriseResourceMultiValue29 = value;
                        break;

                    // Protected actual work is a plain text write, with no extra check from this
                    // method.
                    case PjAssignmentField.pjAssignmentActualWorkProtected:
                        a.ActualWorkProtected = value;
                        break;

                    // Protected actual overtime work is handled the same way as protected actual
                    // work.
                    case PjAssignmentField.pjAssignmentActualOvtWorkProtected:
                        a.ActualOvtWorkProtected = value;
                        break;

                    // Owner takes the text as given, with no lookup against a resource list here.
                    case PjAssignmentField.pjAssignmentOwner:
                        a.Owner = value;
                        break;

                    // The budget work and budget cost fields, with and without a baseline number,
                    // are all written as raw text. There are twenty-four such cases, down to
                    // Baseline10BudgetCost.
                    case PjAssignmentField.pjAssignmentBudgetWork:
                        a.BudgetWork = value;
                        break;

                    case PjAssignmentField.pjAssignmentBudgetCost:
                        a.BudgetCost = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaselineBudgetWork:
                        a.BaselineBudgetWork = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaselineBudgetCost:
                        a.BaselineBudgetCost = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline1BudgetWork:
                        a.Baseline1BudgetWork = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline1BudgetCost:
                        a.Baseline1BudgetCost = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline2BudgetWork:
                        a.Baseline2BudgetWork = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline2BudgetCost:
                        a.Baseline2BudgetCost = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline3BudgetWork:
                        a.Baseline3BudgetWork = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline3BudgetCost:
                        a.Baseline3BudgetCost = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline4BudgetWork:
                        a.Baseline4BudgetWork = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline4BudgetCost:
                        a.Baseline4BudgetCost = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline5BudgetWork:
                        a.Baseline5BudgetWork = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline5BudgetCost:
                        a.Baseline5BudgetCost = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline6BudgetWork:
                        a.Baseline6BudgetWork = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline6BudgetCost:
                        a.Baseline6BudgetCost = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline7BudgetWork:
                        a.Baseline7BudgetWork = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline7BudgetCost:
                        a.Baseline7BudgetCost = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline8BudgetWork:
                        a.Baseline8BudgetWork = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline8BudgetCost:
                        a.Baseline8BudgetCost = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline9BudgetWork:
                        a.Baseline9BudgetWork = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline9BudgetCost:
                        a.Baseline9BudgetCost = value;
                        break;

                    case PjAssignmentField.pjAssignmentBaseline10BudgetWork:
                        a.Baseline10BudgetWork = value;
                        break;

                    // Baseline10BudgetCost is the last named case. Any remapped field that matches
                    // none of the labels falls through to default.
                    case PjAssignmentField.pjAssignmentBaseline10BudgetCost:
                        a.Baseline10BudgetCost = value;
                        break;

                    // The default also receives a PjAssignmentField that holds an undefined
                    // number, which C# allows through a cast, because no label matches it.
                    default:
                        // Fields without a case are reported as not set. No write is attempted.
                        return false;
                }
            }
            catch (Exception)
            {
                // This catches everything thrown in the switch, both parse errors and failures
                // from setting the property. The caller cannot tell these apart from an unknown
                // field.
                return false;
            }
            // Execution reaches this point only through a case's break, so true means the
            // assignment line ran without throwing.
            return true;
        }
    }
}
