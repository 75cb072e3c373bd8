/*
 * Maps a Project assignment field to the text used as its empty or default value, formatted the
 * way that field's values are shown. GetAssignmentFieldDefaultValue first passes the field through
 * GetCorrectedPjAssignmentField, then switches on the result. Related fields are grouped into
 * fall-through case labels that share one return. Some groups return a fixed literal; others
 * depend on the resource type or on the project for duration and currency formatting. Any field
 * not listed, and any field/resource-type pair with no meaningful default, yields an empty string.
 */
using Microsoft.Office.Interop.MSProject;

namespace MSProjectUtilities.Utilities
{
    public static partial class MSPAssignmentUtilities
    {
        /// <summary>
        /// Returns the default display text for aField on an assignment whose resource is of type
        /// rType. The project prj is used only in the branches that build duration strings or
        /// currency strings; every other branch returns without touching it. An empty string means
        /// there is no default, either because the field is unhandled or because it does not apply
        /// to rType.
        /// </summary>
        public static string GetAssignmentFieldDefaultValue(PjAssignmentField aField, PjResourceTypes rType, Project prj)
        {
            // The parameter is overwritten before the switch, so every case below is matched
            // against the corrected value, not the caller's original. A field that is corrected
            // into one of the listed values picks up that value's default.
            aField = GetCorrectedPjAssignmentField(aField);

            // Blank lines between case labels do not end a group. In C#, empty case sections fall
            // through, so every label up to the next return shares that return.
            switch (aField)
            {
                // The custom Number1–Number20 fields take a plain zero, whatever the resource
                // type.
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

                // Enterprise Number1–Number40 join the custom numbers in the same fall-through
                // group and also default to zero.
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
                    // int.ToString() with no format uses the current culture; for zero this is "0"
                    // in common cultures.
                    return 0.ToString();

                // Percent complete is always shown as a percentage, whatever the resource type.
                case PjAssignmentField.pjAssignmentPercentWorkComplete:
                    // "P0" is the percent format with no decimal places, so 0 becomes "0%" under
                    // en-US; some cultures put a space before the sign.
                    return 0.ToString("P0");

                // Assignment units mean something different for each resource type, so the default
                // is chosen from rType.
                case PjAssignmentField.pjAssignmentAssignmentUnits:
                    // Work resources show units as a percentage, for example "0%" under en-US.
                    // Material resources show a bare number, "0".
                    if (rType ==  PjResourceTypes.pjResourceTypeWork)
                        return 0.ToString("P0");
                    else if (rType == PjResourceTypes.pjResourceTypeMaterial)
                        return 0.ToString();
                    // Reached only for resource types other than work and material, such as cost
                    // resources, where units have no default.
                    return string.Empty;

                // Overtime work fields are always given a zero duration in hours, without checking
                // the resource type, unlike the regular work group below.
                case PjAssignmentField.pjAssignmentOvertimeWork:
                case PjAssignmentField.pjAssignmentActualOvertimeWork:
                case PjAssignmentField.pjAssignmentRemainingOvertimeWork:
                    // Zero minutes are formatted with the hour unit and the project's settings, so
                    // the text follows the project's own display of durations.
                    return MSPDurationUtilities.ConvertDurationMinutesToDurationString(0, PjFormatUnit.pjHours, prj);

                // Work, actual, regular, remaining and every baseline work field share one
                // resource-type check.
                case PjAssignmentField.pjAssignmentWork:
                case PjAssignmentField.pjAssignmentActualWork:
                case PjAssignmentField.pjAssignmentRegularWork:
                case PjAssignmentField.pjAssignmentRemainingWork:
                case PjAssignmentField.pjAssignmentBaselineWork:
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
                    // A work resource gets a zero-hour duration string, like the overtime group. A
                    // material resource gets "0", since its work is a quantity, not a time.
                    if (rType == PjResourceTypes.pjResourceTypeWork)
                        return MSPDurationUtilities.ConvertDurationMinutesToDurationString(0, PjFormatUnit.pjHours, prj);
                    else if (rType == PjResourceTypes.pjResourceTypeMaterial)
                        return 0.ToString();
                    // Falls through here for cost resources, so their work fields have no default.
                    return string.Empty;

                // Delay and leveling delay are measured in days, not hours, and have no default
                // for cost resources.
                case PjAssignmentField.pjAssignmentDelay:
                case PjAssignmentField.pjAssignmentLevelingDelay:
                    // Here only the cost type is excluded, so both work and material resources get
                    // the zero-day string.
                    if (rType != PjResourceTypes.pjResourceTypeCost)
                    {
                        // Uses the same helper as the work fields but with the day unit. For the
                        // same zero input, the text differs only in its unit.
                        return MSPDurationUtilities.ConvertDurationMinutesToDurationString(0, PjFormatUnit.pjDays, prj);
                    }
                    return string.Empty;

                // Custom Duration1–Duration10 fields start a group that, with variances and
                // enterprise durations, always formats zero as days.
                case PjAssignmentField.pjAssignmentDuration1:
                case PjAssignmentField.pjAssignmentDuration2:
                case PjAssignmentField.pjAssignmentDuration3:
                case PjAssignmentField.pjAssignmentDuration4:
                case PjAssignmentField.pjAssignmentDuration5:
                case PjAssignmentField.pjAssignmentDuration6:
                case PjAssignmentField.pjAssignmentDuration7:
                case PjAssignmentField.pjAssignmentDuration8:
                case PjAssignmentField.pjAssignmentDuration9:
                case PjAssignmentField.pjAssignmentDuration10:

                // Start and finish variances are grouped with the durations, so they also default
                // to a zero-day duration, not a date.
                case PjAssignmentField.pjAssignmentStartVariance:
                case PjAssignmentField.pjAssignmentFinishVariance:

                // Enterprise Duration1–Duration10 close the day-duration group.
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
                    // No resource-type check here. Every resource type, cost included, gets the
                    // zero-day string for these fields.
                    return MSPDurationUtilities.ConvertDurationMinutesToDurationString(0, PjFormatUnit.pjDays, prj);

                // Overtime cost is the strictest of the cost fields: only work resources get a
                // default.
                case PjAssignmentField.pjAssignmentOvertimeCost:
                    // The project's GetCurrencyString is asked for the text of a zero amount, so
                    // the default follows the project's currency formatting.
                    if (rType == PjResourceTypes.pjResourceTypeWork)
                        return prj.GetCurrencyString(0);
                    // Material and cost resources both end here with no default.
                    return string.Empty;

                // Actual and remaining overtime cost use a different rule from overtime cost
                // itself. They exclude only material resources, so cost resources do get a
                // currency default.
                case PjAssignmentField.pjAssignmentActualOvertimeCost:
                case PjAssignmentField.pjAssignmentRemainingOvertimeCost:
                    // Work and cost resource types pass this test. Only material returns empty.
                    if (rType != PjResourceTypes.pjResourceTypeMaterial)
                    {
                        return prj.GetCurrencyString(0);
                    }
                    return string.Empty;

                // Cost, actual, remaining, baseline and the earned value cost fields begin a large
                // group whose default does not depend on the resource type.
                case PjAssignmentField.pjAssignmentCost:
                case PjAssignmentField.pjAssignmentActualCost:
                case PjAssignmentField.pjAssignmentRemainingCost:
                case PjAssignmentField.pjAssignmentBaselineCost:
                case PjAssignmentField.pjAssignmentBCWS:
                case PjAssignmentField.pjAssignmentBCWP:
                case PjAssignmentField.pjAssignmentACWP:
                case PjAssignmentField.pjAssignmentSV:
                case PjAssignmentField.pjAssignmentCostVariance:

                // Custom Cost1–Cost10 continue the same currency group.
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
                    
                // Cost variance fields and Baseline1–Baseline10 cost are also formatted as a zero
                // currency amount.
                case PjAssignmentField.pjAssignmentCV:
                case PjAssignmentField.pjAssignmentVAC:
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

                // Enterprise Cost1–Cost10 close the currency group.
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
                    // The unconditional currency branch: every resource type gets the project's
                    // zero-currency text for any field in this group.
                    return prj.GetCurrencyString(0);

                // Status fields such as Confirmed and ResponsePending begin the yes/no group that
                // defaults to a negative answer.
                case PjAssignmentField.pjAssignmentConfirmed:
                case PjAssignmentField.pjAssignmentResponsePending:
                case PjAssignmentField.pjAssignmentUpdateNeeded:
                case PjAssignmentField.pjAssignmentTeamStatusPending:

                // Flag1–Flag10 are listed out of numeric order. With fall-through the order of
                // labels does not matter.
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

                // LinkedFields and Overallocated are placed with the flags, so they also default
                // to the negative text.
                case PjAssignmentField.pjAssignmentLinkedFields:
                case PjAssignmentField.pjAssignmentOverallocated:

                // Flag11–Flag20 and FixedMaterialAssignment continue the same group, with no
                // separate handling for material resources.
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
                case PjAssignmentField.pjAssignmentFixedMaterialAssignment:

                // Enterprise Flag1–Flag20 complete the yes/no group.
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
                    // The literal is not localized. It is returned exactly as written for every
                    // field above, whatever the culture or resource type.
                    return "No";

                // Actual start and finish begin the date group. These fields have no zero value,
                // so they get a fixed placeholder instead.
                case PjAssignmentField.pjAssignmentActualStart:
                case PjAssignmentField.pjAssignmentActualFinish:

                // Custom Start1–Start5 and Finish1–Finish5 share the date placeholder.
                // Start6–Start10 and Finish6–Finish10 are listed further down in the same group.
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

                case PjAssignmentField.pjAssignmentBaselineStart:
                case PjAssignmentField.pjAssignmentBaselineFinish:

                // Custom Date1–Date10 are also treated as unset dates.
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

                // Each of the ten numbered baselines contributes both its start and its finish to
                // the date group.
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

                // Enterprise Date1–Date30 close the date group.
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
                    // Like "No", this is a fixed literal shared by every date field above. It does
                    // not depend on prj, rType or the culture.
                    return "NA";

                // Work contour always defaults to the literal "Flat", for any resource type.
                case PjAssignmentField.pjAssignmentWorkContour:
                    return "Flat";

                // The cost rate table applies only to resources that have rates, so cost resources
                // are excluded.
                case PjAssignmentField.pjAssignmentCostRateTable:
                    // Work and material resources both get "A". The value is returned as a
                    // literal, not read from the project.
                    if (rType != PjResourceTypes.pjResourceTypeCost)
                        return "A";
                    return string.Empty;

                // Text, outline code, name, ID and any other field not listed above end here, as
                // do any corrected values the switch does not name. Callers therefore cannot tell
                // "unhandled field" from "no default for this resource type", because both return
                // an empty string.
                default:
                    return string.Empty;
            }
        }
    }
}
