/*
 * Works out the text a new task or resource shows in a given Microsoft Project field, based on the
 * settings of the project passed in. The single static method first picks three duration format
 * units from the project's default duration unit. Then, unless the field counts as an enterprise
 * field, it sorts the field into a group by its identifier and builds the text from fixed strings,
 * project settings, the project calendar or helper formatters. Outline codes are looked up by
 * scanning the project's outline code collection on each call. Nothing is kept between calls, so
 * each result depends only on the field, the project's current settings and, for a few groups, the
 * machine's current culture.
 */
namespace MSProjectUtilities
{
    #region ================================ USING
    
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using Microsoft.Office.Interop.MSProject;
    using System.Windows.Forms;

    #endregion

    /// <summary>
    /// This utility allows us to manage Microsoft Project fields.
    /// </summary>
    public partial class MSPFieldHelper  : IMSPFieldHelper, IDisposable
    {
        #region ================================ PROPERTIES
        #endregion

        #region ================================ METHODS
        #region Public
        #region Static

        #region DEFAULT VALUE

        /// <summary>
        /// Returns the text a new task or resource would show in field f, following the settings of
        /// prj. Enterprise fields and any field not listed in the switch give an empty string.
        /// Every value is display text, so callers should compare it as text and not parse it back.
        /// </summary>
        public static string DefaultValue(PjField f, Project prj)
        {
            // Stays empty when f is an enterprise field, when no case matches, or when a nested
            // switch gets a project setting it does not list. An empty result therefore means "no
            // default", not an error.
            string defaultField = String.Empty;

            // Duration
            PjFormatUnit pjDuration = PjFormatUnit.pjDays;
            // Days are the fallback, so a project whose default unit is days, or any unit not
            // listed below, formats durations in days.
            PjFormatUnit pjDurationEstimated = PjFormatUnit.pjDaysEstimated;
            // The elapsed unit is used only for the level delay, which runs on calendar time
            // rather than working time.
            PjFormatUnit pjElaspsed = PjFormatUnit.pjElapsedDays;

            // IMPORTANT allow to display the right default value
            switch (prj.DefaultDurationUnits)
            {
                // Each case sets all three units together so that the plain, estimated and elapsed
                // forms always use the same unit. Adding a unit means setting all three, or the
                // fields drift to different units.
                case PjUnit.pjMinute:
                    // With minutes as the project's default unit, durations go to the formatter in
                    // the minute unit. The one-day value of an 8-hour calendar is therefore handed
                    // over as 480 minutes in minutes rather than as one day, and every zero-valued
                    // duration field is expressed in minutes too.
                    pjDuration = PjFormatUnit.pjMinutes;
                    pjDurationEstimated = PjFormatUnit.pjMinutesEstimated;
                    pjElaspsed = PjFormatUnit.pjElapsedMinutes;
                    break;

                // With hours as the default unit, the formatter gets the hour unit. The same
                // 480-minute working day of an 8-hour calendar is passed with pjHours, and zero
                // durations use hours as well. Work fields further down always use hours whatever
                // this setting is.
                case PjUnit.pjHour:
                    pjDuration = PjFormatUnit.pjHours;
                    pjDurationEstimated = PjFormatUnit.pjHoursEstimated;
                    pjElaspsed = PjFormatUnit.pjElapsedHours;
                    break;

                // PjUnit and PjFormatUnit are separate enums, so each case maps one to the other
                // by name and does no arithmetic. A week setting must name the week format units
                // explicitly. Reusing the numeric value of the PjUnit member would pick an
                // unrelated format unit.
                case PjUnit.pjWeek:
                    pjDuration = PjFormatUnit.pjWeeks;
                    pjDurationEstimated = PjFormatUnit.pjWeeksEstimated;
                    pjElaspsed = PjFormatUnit.pjElapsedWeeks;
                    break;

                // The switch is on PjUnit, so a case label here must be a PjUnit member such as
                // pjMonthUnit. The values assigned must be PjFormatUnit members such as pjMonths.
                // The compiler rejects a PjFormatUnit constant used as a label in this switch,
                // which keeps the two enums from being mixed up by mistake.
                case PjUnit.pjMonthUnit:
                    pjDuration = PjFormatUnit.pjMonths;
                    pjDurationEstimated = PjFormatUnit.pjMonthsEstimated;
                    pjElaspsed = PjFormatUnit.pjElapsedMonths;
                    break;
            }

            // Only non-enterprise fields get a default. For an enterprise field this check skips
            // the whole switch, so the method returns the empty string.
            if (!IsFieldAnEnterpriseField(f))
            {
                // A field should appear in only one case label; C# rejects a duplicate label at
                // compile time. To move a field to another group, remove it from its current list.
                switch (f)
                {
                    // returns the corresponding OutLine Codes Default Values
                    case PjField.pjTaskOutlineCode1:
                    // The ten task outline code fields share one lookup. Which of the ten was
                    // asked for matters only at the TryGetValue step, where f picks the matching
                    // entry from the map built from the project's outline codes.
                    case PjField.pjTaskOutlineCode2:
                    case PjField.pjTaskOutlineCode3:
                    case PjField.pjTaskOutlineCode4:
                    case PjField.pjTaskOutlineCode5:
                    case PjField.pjTaskOutlineCode6:
                    case PjField.pjTaskOutlineCode7:
                    case PjField.pjTaskOutlineCode8:
                    case PjField.pjTaskOutlineCode9:
                    case PjField.pjTaskOutlineCode10:

                        // The map is rebuilt on every call, so outline codes added to the project
                        // since the last call are always picked up.
                        var outlineCodes = new Dictionary<PjField, string>();
                        // Declared before the lookup because TryGetValue writes to it as an out
                        // argument. Its value is read only when TryGetValue returns true, so
                        // whatever it holds after a failed lookup never reaches the result.
                        String defaultValue;

                        // Every outline code defined in the project is added, not only the one for
                        // f, so the work in this case grows with the number of outline codes the
                        // project holds. When the project defines none, the map stays empty,
                        // TryGetValue fails and the empty default is returned.
                        foreach (OutlineCode outlineCode in prj.OutlineCodes)
                        {
                            // Dictionary.Add throws ArgumentException if two outline codes report
                            // the same FieldID. The cast assumes FieldID uses the same numbering
                            // as PjField, so TryGetValue can match it against f.
                            outlineCodes.Add((PjField)outlineCode.FieldID, outlineCode.DefaultValue);
                        }

                        // keep the empty value when the outline code has no default value
                        if (outlineCodes.TryGetValue(f, out defaultValue))
                        {
                            // Outline codes with no entry in prj.OutlineCodes leave the empty
                            // default in place.
                            defaultField = defaultValue;
                        }

                        // This break ends the outline code case whether or not a match was found.
                        // An outline code field with no entry goes straight to the final return
                        // and gives the empty string set at the start.
                        break;

                    // returns the corresponding Date Default Values
                    case PjField.pjTaskConstraintDate:
                    // The constraint date, listed first in this group, gives "NA" like the other
                    // dates, even though the constraint type further down defaults to As Soon As
                    // Possible or As Late As Possible. Actual start and finish and the baseline
                    // start and finish also read "NA", since a new task has no progress and no
                    // saved baseline.
                    case PjField.pjTaskActualStart:
                    case PjField.pjTaskActualFinish:
                    case PjField.pjTaskBaselineStart:
                    case PjField.pjTaskBaselineFinish:
                    // Custom start and finish fields 1 to 5 appear here in pairs, and 6 to 10
                    // appear further down in the same group. Both halves give "NA", so adding a
                    // custom date elsewhere in this list changes nothing about its result.
                    case PjField.pjTaskStart1:
                    case PjField.pjTaskFinish1:
                    case PjField.pjTaskStart2:
                    case PjField.pjTaskFinish2:
                    case PjField.pjTaskStart3:
                    case PjField.pjTaskFinish3:
                    case PjField.pjTaskStart4:
                    case PjField.pjTaskFinish4:
                    case PjField.pjTaskStart5:
                    case PjField.pjTaskFinish5:
                    // Resume and stop are included, so a task with no recorded interruption shows
                    // "NA" for both. The custom Date1 to Date10 fields that follow also read "NA"
                    // rather than a formatted empty date.
                    case PjField.pjTaskResume:
                    case PjField.pjTaskStop:
                    case PjField.pjTaskDate1:
                    case PjField.pjTaskDate2:
                    case PjField.pjTaskDate3:
                    case PjField.pjTaskDate4:
                    case PjField.pjTaskDate5:
                    case PjField.pjTaskDate6:
                    case PjField.pjTaskDate7:
                    case PjField.pjTaskDate8:
                    case PjField.pjTaskDate9:
                    case PjField.pjTaskDate10:
                    case PjField.pjTaskStart6:
                    case PjField.pjTaskFinish6:
                    case PjField.pjTaskStart7:
                    case PjField.pjTaskFinish7:
                    case PjField.pjTaskStart8:
                    case PjField.pjTaskFinish8:
                    case PjField.pjTaskStart9:
                    case PjField.pjTaskFinish9:
                    case PjField.pjTaskStart10:
                    case PjField.pjTaskFinish10:
                    // Preleveled start and finish give "NA" rather than a date built from the
                    // project start or finish. Task Start and Finish, by contrast, have their own
                    // cases that compute dates from the scheduling direction.
                    case PjField.pjTaskPreleveledStart:
                    case PjField.pjTaskPreleveledFinish:
                    // The deadline joins the "NA" group, so a new task shows no deadline. The
                    // numbered baseline start and finish pairs that follow behave the same way for
                    // every baseline from 1 to 10.
                    case PjField.pjTaskDeadline:
                    case PjField.pjTaskBaseline1Start:
                    case PjField.pjTaskBaseline1Finish:
                    case PjField.pjTaskBaseline2Start:
                    case PjField.pjTaskBaseline2Finish:
                    case PjField.pjTaskBaseline3Start:
                    case PjField.pjTaskBaseline3Finish:
                    case PjField.pjTaskBaseline4Start:
                    case PjField.pjTaskBaseline4Finish:
                    case PjField.pjTaskBaseline5Start:
                    case PjField.pjTaskBaseline5Finish:
                    case PjField.pjTaskBaseline6Start:
                    case PjField.pjTaskBaseline6Finish:
                    case PjField.pjTaskBaseline7Start:
                    case PjField.pjTaskBaseline7Finish:
                    case PjField.pjTaskBaseline8Start:
                    case PjField.pjTaskBaseline8Finish:
                    case PjField.pjTaskBaseline9Start:
                    case PjField.pjTaskBaseline9Finish:
                    case PjField.pjTaskBaseline10Start:
                    case PjField.pjTaskBaseline10Finish:
                    // Enterprise date labels are listed here, but they reach this switch only when
                    // IsFieldAnEnterpriseField returns false for them, because the outer check
                    // runs first. Whatever that check decides, keeping the labels here means such
                    // a field would still read "NA" if it got through.
                    case PjField.pjTaskEnterpriseDate1:
                    case PjField.pjTaskEnterpriseDate2:
                    case PjField.pjTaskEnterpriseDate3:
                    case PjField.pjTaskEnterpriseDate4:
                    case PjField.pjTaskEnterpriseDate5:
                    case PjField.pjTaskEnterpriseDate6:
                    case PjField.pjTaskEnterpriseDate7:
                    case PjField.pjTaskEnterpriseDate8:
                    case PjField.pjTaskEnterpriseDate9:
                    case PjField.pjTaskEnterpriseDate10:
                    case PjField.pjTaskEnterpriseDate11:
                    case PjField.pjTaskEnterpriseDate12:
                    case PjField.pjTaskEnterpriseDate13:
                    case PjField.pjTaskEnterpriseDate14:
                    case PjField.pjTaskEnterpriseDate15:
                    case PjField.pjTaskEnterpriseDate16:
                    case PjField.pjTaskEnterpriseDate17:
                    case PjField.pjTaskEnterpriseDate18:
                    case PjField.pjTaskEnterpriseDate19:
                    case PjField.pjTaskEnterpriseDate20:
                    case PjField.pjTaskEnterpriseDate21:
                    case PjField.pjTaskEnterpriseDate22:
                    case PjField.pjTaskEnterpriseDate23:
                    case PjField.pjTaskEnterpriseDate24:
                    case PjField.pjTaskEnterpriseDate25:
                    case PjField.pjTaskEnterpriseDate26:
                    case PjField.pjTaskEnterpriseDate27:
                    case PjField.pjTaskEnterpriseDate28:
                    case PjField.pjTaskEnterpriseDate29:
                    case PjField.pjTaskEnterpriseDate30:
                    // The enterprise project date fields from 1 to 30 follow the same rule as the
                    // enterprise task dates above them: they reach this label only past the outer
                    // enterprise check, and they read "NA" when they do.
                    case PjField.pjTaskEnterpriseProjectDate1:
                    case PjField.pjTaskEnterpriseProjectDate2:
                    case PjField.pjTaskEnterpriseProjectDate3:
                    case PjField.pjTaskEnterpriseProjectDate4:
                    case PjField.pjTaskEnterpriseProjectDate5:
                    case PjField.pjTaskEnterpriseProjectDate6:
                    case PjField.pjTaskEnterpriseProjectDate7:
                    case PjField.pjTaskEnterpriseProjectDate8:
                    case PjField.pjTaskEnterpriseProjectDate9:
                    case PjField.pjTaskEnterpriseProjectDate10:
                    case PjField.pjTaskEnterpriseProjectDate11:
                    case PjField.pjTaskEnterpriseProjectDate12:
                    case PjField.pjTaskEnterpriseProjectDate13:
                    case PjField.pjTaskEnterpriseProjectDate14:
                    case PjField.pjTaskEnterpriseProjectDate15:
                    case PjField.pjTaskEnterpriseProjectDate16:
                    case PjField.pjTaskEnterpriseProjectDate17:
                    case PjField.pjTaskEnterpriseProjectDate18:
                    case PjField.pjTaskEnterpriseProjectDate19:
                    case PjField.pjTaskEnterpriseProjectDate20:
                    case PjField.pjTaskEnterpriseProjectDate21:
                    case PjField.pjTaskEnterpriseProjectDate22:
                    case PjField.pjTaskEnterpriseProjectDate23:
                    case PjField.pjTaskEnterpriseProjectDate24:
                    case PjField.pjTaskEnterpriseProjectDate25:
                    case PjField.pjTaskEnterpriseProjectDate26:
                    case PjField.pjTaskEnterpriseProjectDate27:
                    case PjField.pjTaskEnterpriseProjectDate28:
                    case PjField.pjTaskEnterpriseProjectDate29:
                    case PjField.pjTaskEnterpriseProjectDate30:
                    // Deliverable start and finish, together with every baseline deliverable pair
                    // from the unnumbered baseline to baseline 10, read "NA" for a new task.
                    case PjField.pjTaskDeliverableStart:
                    case PjField.pjTaskDeliverableFinish:
                    case PjField.pjTaskBaselineDeliverableStart:
                    case PjField.pjTaskBaselineDeliverableFinish:
                    case PjField.pjTaskBaseline1DeliverableStart:
                    case PjField.pjTaskBaseline1DeliverableFinish:
                    case PjField.pjTaskBaseline2DeliverableStart:
                    case PjField.pjTaskBaseline2DeliverableFinish:
                    case PjField.pjTaskBaseline3DeliverableStart:
                    case PjField.pjTaskBaseline3DeliverableFinish:
                    case PjField.pjTaskBaseline4DeliverableStart:
                    case PjField.pjTaskBaseline4DeliverableFinish:
                    case PjField.pjTaskBaseline5DeliverableStart:
                    case PjField.pjTaskBaseline5DeliverableFinish:
                    case PjField.pjTaskBaseline6DeliverableStart:
                    case PjField.pjTaskBaseline6DeliverableFinish:
                    case PjField.pjTaskBaseline7DeliverableStart:
                    case PjField.pjTaskBaseline7DeliverableFinish:
                    case PjField.pjTaskBaseline8DeliverableStart:
                    case PjField.pjTaskBaseline8DeliverableFinish:
                    case PjField.pjTaskBaseline9DeliverableStart:
                    case PjField.pjTaskBaseline9DeliverableFinish:
                    case PjField.pjTaskBaseline10DeliverableStart:
                    case PjField.pjTaskBaseline10DeliverableFinish:
                    // The baseline start and finish text fields hold dates as text, but they
                    // follow the date rule here and give "NA" rather than a formatted date string
                    // built from the project start or finish.
                    case PjField.pjTaskBaselineStartText:
                    case PjField.pjTaskBaselineFinishText:
                    case PjField.pjTaskBaseline1StartText:
                    case PjField.pjTaskBaseline1FinishText:
                    case PjField.pjTaskBaseline2StartText:
                    case PjField.pjTaskBaseline2FinishText:
                    case PjField.pjTaskBaseline3StartText:
                    case PjField.pjTaskBaseline3FinishText:
                    case PjField.pjTaskBaseline4StartText:
                    case PjField.pjTaskBaseline4FinishText:
                    case PjField.pjTaskBaseline5StartText:
                    case PjField.pjTaskBaseline5FinishText:
                    case PjField.pjTaskBaseline6StartText:
                    case PjField.pjTaskBaseline6FinishText:
                    case PjField.pjTaskBaseline7StartText:
                    case PjField.pjTaskBaseline7FinishText:
                    case PjField.pjTaskBaseline8StartText:
                    case PjField.pjTaskBaseline8FinishText:
                    case PjField.pjTaskBaseline9StartText:
                    case PjField.pjTaskBaseline9FinishText:
                    case PjField.pjTaskBaseline10StartText:
                    case PjField.pjTaskBaseline10FinishText:
                    // Resource availability from and to also give "NA", so a new resource gets no
                    // availability bounds in its default text. Resource custom start, finish and
                    // date fields follow in the same group.
                    case PjField.pjResourceAvailableFrom:
                    case PjField.pjResourceAvailableTo:
                    case PjField.pjResourceStart1:
                    case PjField.pjResourceStart2:
                    case PjField.pjResourceStart3:
                    case PjField.pjResourceStart4:
                    case PjField.pjResourceStart5:
                    case PjField.pjResourceFinish1:
                    case PjField.pjResourceFinish2:
                    case PjField.pjResourceFinish3:
                    case PjField.pjResourceFinish4:
                    case PjField.pjResourceFinish5:
                    case PjField.pjResourceDate1:
                    case PjField.pjResourceDate2:
                    case PjField.pjResourceDate3:
                    case PjField.pjResourceDate4:
                    case PjField.pjResourceDate5:
                    case PjField.pjResourceDate6:
                    case PjField.pjResourceDate7:
                    case PjField.pjResourceDate8:
                    case PjField.pjResourceDate9:
                    case PjField.pjResourceDate10:
                    case PjField.pjResourceFinish6:
                    case PjField.pjResourceFinish7:
                    case PjField.pjResourceFinish8:
                    case PjField.pjResourceFinish9:
                    case PjField.pjResourceFinish10:
                    case PjField.pjResourceStart6:
                    case PjField.pjResourceStart7:
                    case PjField.pjResourceStart8:
                    case PjField.pjResourceStart9:
                    case PjField.pjResourceStart10:
                    case PjField.pjResourceBaselineStart:
                    case PjField.pjResourceBaselineFinish:
                    // Resource Start and Finish are grouped with the resource dates and read "NA".
                    // Task Start and Finish are computed from the project's dates in their own
                    // cases further down, so tasks and resources differ here.
                    case PjField.pjResourceFinish:
                    case PjField.pjResourceStart:
                    case PjField.pjResourceBaseline1Start:
                    case PjField.pjResourceBaseline1Finish:
                    case PjField.pjResourceBaseline2Start:
                    case PjField.pjResourceBaseline2Finish:
                    case PjField.pjResourceBaseline3Start:
                    case PjField.pjResourceBaseline3Finish:
                    case PjField.pjResourceBaseline4Start:
                    case PjField.pjResourceBaseline4Finish:
                    case PjField.pjResourceBaseline5Start:
                    case PjField.pjResourceBaseline5Finish:
                    case PjField.pjResourceBaseline6Start:
                    case PjField.pjResourceBaseline6Finish:
                    case PjField.pjResourceBaseline7Start:
                    case PjField.pjResourceBaseline7Finish:
                    case PjField.pjResourceBaseline8Start:
                    case PjField.pjResourceBaseline8Finish:
                    case PjField.pjResourceBaseline9Start:
                    case PjField.pjResourceBaseline9Finish:
                    case PjField.pjResourceBaseline10Start:
                    case PjField.pjResourceBaseline10Finish:
                    // The resource enterprise date fields from 1 to 30 are listed under the same
                    // rule as the task enterprise dates: the outer enterprise check decides first,
                    // and any that pass it read "NA".
                    case PjField.pjResourceEnterpriseDate1:
                    case PjField.pjResourceEnterpriseDate2:
                    case PjField.pjResourceEnterpriseDate3:
                    case PjField.pjResourceEnterpriseDate4:
                    case PjField.pjResourceEnterpriseDate5:
                    case PjField.pjResourceEnterpriseDate6:
                    case PjField.pjResourceEnterpriseDate7:
                    case PjField.pjResourceEnterpriseDate8:
                    case PjField.pjResourceEnterpriseDate9:
                    case PjField.pjResourceEnterpriseDate10:
                    case PjField.pjResourceEnterpriseDate11:
                    case PjField.pjResourceEnterpriseDate12:
                    case PjField.pjResourceEnterpriseDate13:
                    case PjField.pjResourceEnterpriseDate14:
                    case PjField.pjResourceEnterpriseDate15:
                    case PjField.pjResourceEnterpriseDate16:
                    case PjField.pjResourceEnterpriseDate17:
                    case PjField.pjResourceEnterpriseDate18:
                    case PjField.pjResourceEnterpriseDate19:
                    case PjField.pjResourceEnterpriseDate20:
                    case PjField.pjResourceEnterpriseDate21:
                    case PjField.pjResourceEnterpriseDate22:
                    case PjField.pjResourceEnterpriseDate23:
                    case PjField.pjResourceEnterpriseDate24:
                    case PjField.pjResourceEnterpriseDate25:
                    case PjField.pjResourceEnterpriseDate26:
                    case PjField.pjResourceEnterpriseDate27:
                    case PjField.pjResourceEnterpriseDate28:
                    case PjField.pjResourceEnterpriseDate29:
                    case PjField.pjResourceEnterpriseDate30:
                    // The enterprise last-modified date of a resource closes the date group and
                    // also gives "NA".
                    case PjField.pjResourceEnterpriseLastModifiedDate:
                        // Every date field, including baseline text dates and resource
                        // availability dates, shows "NA" until a date is set. This string is fixed
                        // and is not localized.
                        defaultField = "NA";
                        // C# forbids falling through from one non-empty case section into the
                        // next. Each group therefore ends in its own break, and a new group added
                        // to this switch needs one too or it will not compile.
                        break;
                    // Critical, milestone, marked, rollup, summary and the other status markers
                    // share the "No" default with the custom flags. Task flags 1 to 10 here and 11
                    // to 20 further down belong to this same section.
                    case PjField.pjTaskCritical:
                    case PjField.pjTaskMilestone:
                    case PjField.pjTaskMarked:
                    case PjField.pjTaskFlag1:
                    case PjField.pjTaskFlag2:
                    case PjField.pjTaskFlag3:
                    case PjField.pjTaskFlag4:
                    case PjField.pjTaskFlag5:
                    case PjField.pjTaskFlag6:
                    case PjField.pjTaskFlag7:
                    case PjField.pjTaskFlag8:
                    case PjField.pjTaskFlag9:
                    case PjField.pjTaskFlag10:
                    case PjField.pjTaskRollup:
                    case PjField.pjTaskSummary:
                    case PjField.pjTaskLinkedFields:
                    case PjField.pjTaskHideBar:
                    case PjField.pjTaskConfirmed:
                    case PjField.pjTaskUpdateNeeded:
                    case PjField.pjTaskRecurring:
                    // The assignment, overallocation, external-task and read-only subproject
                    // markers are all off for a new item and read "No".
                    case PjField.pjTaskIsAssignment:
                    case PjField.pjTaskOverallocated:
                    case PjField.pjTaskExternalTask:
                    case PjField.pjTaskSubprojectReadOnly:
                    // The response-pending and team-status-pending markers also read "No", as do
                    // flags 11 to 20 and the ignore-resource-calendar and group-by-summary markers
                    // listed next.
                    case PjField.pjTaskResponsePending:
                    case PjField.pjTaskTeamStatusPending:
                    case PjField.pjTaskFlag11:
                    case PjField.pjTaskFlag12:
                    case PjField.pjTaskFlag13:
                    case PjField.pjTaskFlag14:
                    case PjField.pjTaskFlag15:
                    case PjField.pjTaskFlag16:
                    case PjField.pjTaskFlag17:
                    case PjField.pjTaskFlag18:
                    case PjField.pjTaskFlag19:
                    case PjField.pjTaskFlag20:
                    case PjField.pjTaskIgnoreResourceCalendar:
                    case PjField.pjTaskGroupBySummary:
                    // The enterprise task flags and enterprise project flags are listed here and
                    // give "No". Like the other enterprise labels, they reach this point only if
                    // the outer enterprise check lets them through.
                    case PjField.pjTaskEnterpriseFlag1:
                    case PjField.pjTaskEnterpriseFlag2:
                    case PjField.pjTaskEnterpriseFlag3:
                    case PjField.pjTaskEnterpriseFlag4:
                    case PjField.pjTaskEnterpriseFlag5:
                    case PjField.pjTaskEnterpriseFlag6:
                    case PjField.pjTaskEnterpriseFlag7:
                    case PjField.pjTaskEnterpriseFlag8:
                    case PjField.pjTaskEnterpriseFlag9:
                    case PjField.pjTaskEnterpriseFlag10:
                    case PjField.pjTaskEnterpriseFlag11:
                    case PjField.pjTaskEnterpriseFlag12:
                    case PjField.pjTaskEnterpriseFlag13:
                    case PjField.pjTaskEnterpriseFlag14:
                    case PjField.pjTaskEnterpriseFlag15:
                    case PjField.pjTaskEnterpriseFlag16:
                    case PjField.pjTaskEnterpriseFlag17:
                    case PjField.pjTaskEnterpriseFlag18:
                    case PjField.pjTaskEnterpriseFlag19:
                    case PjField.pjTaskEnterpriseFlag20:
                    case PjField.pjTaskEnterpriseProjectFlag1:
                    case PjField.pjTaskEnterpriseProjectFlag2:
                    case PjField.pjTaskEnterpriseProjectFlag3:
                    case PjField.pjTaskEnterpriseProjectFlag4:
                    case PjField.pjTaskEnterpriseProjectFlag5:
                    case PjField.pjTaskEnterpriseProjectFlag6:
                    case PjField.pjTaskEnterpriseProjectFlag7:
                    case PjField.pjTaskEnterpriseProjectFlag8:
                    case PjField.pjTaskEnterpriseProjectFlag9:
                    case PjField.pjTaskEnterpriseProjectFlag10:
                    case PjField.pjTaskEnterpriseProjectFlag11:
                    case PjField.pjTaskEnterpriseProjectFlag12:
                    case PjField.pjTaskEnterpriseProjectFlag13:
                    case PjField.pjTaskEnterpriseProjectFlag14:
                    case PjField.pjTaskEnterpriseProjectFlag15:
                    case PjField.pjTaskEnterpriseProjectFlag16:
                    case PjField.pjTaskEnterpriseProjectFlag17:
                    case PjField.pjTaskEnterpriseProjectFlag18:
                    case PjField.pjTaskEnterpriseProjectFlag19:
                    case PjField.pjTaskEnterpriseProjectFlag20:
                    // The enterprise project number fields sit in this yes/no group, so they give
                    // "No", not the "0" that the other number fields get in the number group
                    // further down. Moving them into that group would change their default to "0".
                    case PjField.pjTaskEnterpriseProjectNumber1:
                    case PjField.pjTaskEnterpriseProjectNumber2:
                    case PjField.pjTaskEnterpriseProjectNumber3:
                    case PjField.pjTaskEnterpriseProjectNumber4:
                    case PjField.pjTaskEnterpriseProjectNumber5:
                    case PjField.pjTaskEnterpriseProjectNumber6:
                    case PjField.pjTaskEnterpriseProjectNumber7:
                    case PjField.pjTaskEnterpriseProjectNumber8:
                    case PjField.pjTaskEnterpriseProjectNumber9:
                    case PjField.pjTaskEnterpriseProjectNumber10:
                    case PjField.pjTaskEnterpriseProjectNumber11:
                    case PjField.pjTaskEnterpriseProjectNumber12:
                    case PjField.pjTaskEnterpriseProjectNumber13:
                    case PjField.pjTaskEnterpriseProjectNumber14:
                    case PjField.pjTaskEnterpriseProjectNumber15:
                    case PjField.pjTaskEnterpriseProjectNumber16:
                    case PjField.pjTaskEnterpriseProjectNumber17:
                    case PjField.pjTaskEnterpriseProjectNumber18:
                    case PjField.pjTaskEnterpriseProjectNumber19:
                    case PjField.pjTaskEnterpriseProjectNumber20:
                    case PjField.pjTaskEnterpriseProjectNumber21:
                    case PjField.pjTaskEnterpriseProjectNumber22:
                    case PjField.pjTaskEnterpriseProjectNumber23:
                    case PjField.pjTaskEnterpriseProjectNumber24:
                    case PjField.pjTaskEnterpriseProjectNumber25:
                    case PjField.pjTaskEnterpriseProjectNumber26:
                    case PjField.pjTaskEnterpriseProjectNumber27:
                    case PjField.pjTaskEnterpriseProjectNumber28:
                    case PjField.pjTaskEnterpriseProjectNumber29:
                    case PjField.pjTaskEnterpriseProjectNumber30:
                    case PjField.pjTaskEnterpriseProjectNumber31:
                    case PjField.pjTaskEnterpriseProjectNumber32:
                    case PjField.pjTaskEnterpriseProjectNumber33:
                    case PjField.pjTaskEnterpriseProjectNumber34:
                    case PjField.pjTaskEnterpriseProjectNumber35:
                    case PjField.pjTaskEnterpriseProjectNumber36:
                    case PjField.pjTaskEnterpriseProjectNumber37:
                    case PjField.pjTaskEnterpriseProjectNumber38:
                    case PjField.pjTaskEnterpriseProjectNumber39:
                    case PjField.pjTaskEnterpriseProjectNumber40:
                    // Placeholder, warning and ignore-warnings also default to "No".
                    case PjField.pjTaskPlaceholder:
                    case PjField.pjTaskWarning:
                    case PjField.pjTaskIgnoreWarnings:
                    // The four task path markers for driving and non-driving predecessors and
                    // successors read "No", so a new task is not marked as part of any highlighted
                    // path.
                    case PjField.pjTaskPathDrivingPredecessor:
                    case PjField.pjTaskPathPredecessor:
                    case PjField.pjTaskPathDrivenSuccessor:
                    case PjField.pjTaskPathSuccessor:
                    // This field is given only by its number and is treated as a flag with a "No"
                    // default.
                    case (PjField)188745065:
                    // Resource markers start here. Overallocated and linked fields read "No" like
                    // the task markers. Together with the resource flags that follow, they make
                    // this section cover both task and resource yes/no fields.
                    case PjField.pjResourceOverallocated:
                    case PjField.pjResourceLinkedFields:
                    // Flag10 comes before Flag1 in this list. The order of labels within a section
                    // has no effect, because any label in the section selects the same statements.
                    case PjField.pjResourceFlag10:
                    case PjField.pjResourceFlag1:
                    case PjField.pjResourceFlag2:
                    case PjField.pjResourceFlag3:
                    case PjField.pjResourceFlag4:
                    case PjField.pjResourceFlag5:
                    case PjField.pjResourceFlag6:
                    case PjField.pjResourceFlag7:
                    case PjField.pjResourceFlag8:
                    case PjField.pjResourceFlag9:
                    // The resource assignment marker and resource flags 11 to 20 continue the "No"
                    // group, followed by the confirmed, pending and update-needed markers.
                    case PjField.pjResourceIsAssignment:
                    case PjField.pjResourceFlag11:
                    case PjField.pjResourceFlag12:
                    case PjField.pjResourceFlag13:
                    case PjField.pjResourceFlag14:
                    case PjField.pjResourceFlag15:
                    case PjField.pjResourceFlag16:
                    case PjField.pjResourceFlag17:
                    case PjField.pjResourceFlag18:
                    case PjField.pjResourceFlag19:
                    case PjField.pjResourceFlag20:
                    case PjField.pjResourceConfirmed:
                    case PjField.pjResourceResponsePending:
                    case PjField.pjResourceTeamStatusPending:
                    case PjField.pjResourceUpdateNeeded:
                    case PjField.pjResourceGroupbySummary:
                    // Enterprise resource flags 1 to 20 are listed here and give "No" if they pass
                    // the outer enterprise check.
                    case PjField.pjResourceEnterpriseFlag1:
                    case PjField.pjResourceEnterpriseFlag2:
                    case PjField.pjResourceEnterpriseFlag3:
                    case PjField.pjResourceEnterpriseFlag4:
                    case PjField.pjResourceEnterpriseFlag5:
                    case PjField.pjResourceEnterpriseFlag6:
                    case PjField.pjResourceEnterpriseFlag7:
                    case PjField.pjResourceEnterpriseFlag8:
                    case PjField.pjResourceEnterpriseFlag9:
                    case PjField.pjResourceEnterpriseFlag10:
                    case PjField.pjResourceEnterpriseFlag11:
                    case PjField.pjResourceEnterpriseFlag12:
                    case PjField.pjResourceEnterpriseFlag13:
                    case PjField.pjResourceEnterpriseFlag14:
                    case PjField.pjResourceEnterpriseFlag15:
                    case PjField.pjResourceEnterpriseFlag16:
                    case PjField.pjResourceEnterpriseFlag17:
                    case PjField.pjResourceEnterpriseFlag18:
                    case PjField.pjResourceEnterpriseFlag19:
                    case PjField.pjResourceEnterpriseFlag20:
                    // The generic, enterprise base calendar, name-used, enterprise, checked-out,
                    // team member and inactive markers of a resource all read "No".
                    case PjField.pjResourceEnterpriseGeneric:
                    case PjField.pjResourceEnterpriseBaseCalendar:
                    case PjField.pjResourceEnterpriseNameUsed:
                    case PjField.pjResourceEnterprise:
                    case PjField.pjResourceEnterpriseIsCheckedOut:
                    case PjField.pjResourceEnterpriseTeamMember:
                    case PjField.pjResourceEnterpriseInactive:
                    // Budget, import and team resource markers close the group, so a new resource
                    // is neither a budget resource nor a team resource by default.
                    case PjField.pjResourceBudget:
                    case PjField.pjImportResource:
                    case PjField.pjResourceIsTeam:
                        // Flags and yes/no fields that are off for a new item. The string is fixed
                        // English, not the project's language.
                        defaultField = "No";
                        // Ends the "No" section. Any field added above this break with its own
                        // value must get a separate section; otherwise it picks up "No".
                        break;
                    // Can-split leveling and leveling of assignments are on by default and share
                    // the "Yes" text with the estimated markers listed next.
                    case PjField.pjTaskLevelCanSplit:
                    case PjField.pjTaskLevelAssignments:
                    // pjTaskEstimated and every numbered and baseline estimated-duration marker
                    // give "Yes". The duration text itself, handled further down, picks its unit
                    // from ShowEstimatedDuration, so the two are decided separately.
                    case PjField.pjTaskEstimated:
                    case PjField.pjTaskDuration1Estimated:
                    case PjField.pjTaskDuration2Estimated:
                    case PjField.pjTaskDuration3Estimated:
                    case PjField.pjTaskDuration4Estimated:
                    case PjField.pjTaskDuration5Estimated:
                    case PjField.pjTaskDuration6Estimated:
                    case PjField.pjTaskDuration7Estimated:
                    case PjField.pjTaskDuration8Estimated:
                    case PjField.pjTaskDuration9Estimated:
                    case PjField.pjTaskDuration10Estimated:
                    case PjField.pjTaskBaselineDurationEstimated:
                    case PjField.pjTaskBaseline1DurationEstimated:
                    case PjField.pjTaskBaseline2DurationEstimated:
                    case PjField.pjTaskBaseline3DurationEstimated:
                    case PjField.pjTaskBaseline4DurationEstimated:
                    case PjField.pjTaskBaseline5DurationEstimated:
                    case PjField.pjTaskBaseline6DurationEstimated:
                    case PjField.pjTaskBaseline7DurationEstimated:
                    case PjField.pjTaskBaseline8DurationEstimated:
                    case PjField.pjTaskBaseline9DurationEstimated:
                    case PjField.pjTaskBaseline10DurationEstimated:
                    // The published, active and start, finish and duration validity markers read
                    // "Yes", so a new task starts out active, published and valid.
                    case PjField.pjTaskIsPublished:
                    case PjField.pjTaskActive:
                    case PjField.pjTaskIsStartValid:
                    case PjField.pjTaskIsFinishValid:
                    case PjField.pjTaskIsDurationValid:
                    // Resource can-level and enterprise required-values also read "Yes", which
                    // makes this the only section where resource markers are on by default.
                    case PjField.pjResourceCanLevel:
                    case PjField.pjResourceEnterpriseRequiredValues:
                        // Yes/no fields that start on, including every estimated-duration marker.
                        // These are "Yes" whatever prj.ShowEstimatedDuration is set to.
                        defaultField = "Yes";
                        // Ends the "Yes" section. The group-by-summary and other yes/no fields
                        // listed earlier stay "No", so moving a field between these two sections
                        // flips its default.
                        break;
                    // Duration, remaining duration and duration text all show the same
                    // one-working-day value, since a new task has no progress and its remaining
                    // duration equals its full duration.
                    case PjField.pjTaskDuration:
                    case PjField.pjTaskRemainingDuration:
                    // The duration text field shares the computed one-day value rather than a
                    // fixed string, so it follows both the calendar's hours per day and the
                    // project's default unit.
                    case PjField.pjTaskDurationText:
                        // Duration shows one working day. The estimated unit is used only when the
                        // project shows estimates, which appends the estimate marker to the text.
                        if (prj.ShowEstimatedDuration)
                        {
                            // The minutes are one working day: HoursPerDay 8 gives 8 * 60 = 480
                            // minutes, formatted in the default unit, for example as one day. The
                            // int cast truncates, so 7.75 hours gives 465 minutes and not 465.0.
                            defaultField = MSPDurationUtilities.ConvertDurationMinutesToDurationString((int)(prj.Calendar.HoursPerDay() * 60), pjDurationEstimated, prj);
                        }
                        else
                        {
                            // Same one-day minute count as the estimated branch, but formatted in
                            // the plain unit, so no estimate marker is added. For example, a
                            // calendar with HoursPerDay 7.5 passes 450 minutes here.
                            defaultField = MSPDurationUtilities.ConvertDurationMinutesToDurationString((int)(prj.Calendar.HoursPerDay() * 60), pjDuration, prj);
                        }
                        // Ends the Duration section. Both branches format the same number of
                        // minutes and differ only in the unit passed to the formatter.
                        break;
                    // Baseline durations and the duration variance start at zero, but still follow
                    // the estimated-duration setting like the task duration does.
                    case PjField.pjTaskBaselineDuration:
                    // The duration variance is grouped with the baseline durations rather than
                    // with start and finish variance. It therefore follows ShowEstimatedDuration,
                    // while those two do not.
                    case PjField.pjTaskDurationVariance:
                    case PjField.pjTaskBaseline1Duration:
                    case PjField.pjTaskBaseline2Duration:
                    case PjField.pjTaskBaseline3Duration:
                    case PjField.pjTaskBaseline4Duration:
                    case PjField.pjTaskBaseline5Duration:
                    case PjField.pjTaskBaseline6Duration:
                    case PjField.pjTaskBaseline7Duration:
                    case PjField.pjTaskBaseline8Duration:
                    case PjField.pjTaskBaseline9Duration:
                    case PjField.pjTaskBaseline10Duration:
                    // The baseline duration text fields share the zero value of the numeric
                    // baseline durations, so text and number forms of each baseline read the same.
                    case PjField.pjTaskBaselineDurationText:
                    case PjField.pjTaskBaseline1DurationText:
                    case PjField.pjTaskBaseline2DurationText:
                    case PjField.pjTaskBaseline3DurationText:
                    case PjField.pjTaskBaseline4DurationText:
                    case PjField.pjTaskBaseline5DurationText:
                    case PjField.pjTaskBaseline6DurationText:
                    case PjField.pjTaskBaseline7DurationText:
                    case PjField.pjTaskBaseline8DurationText:
                    case PjField.pjTaskBaseline9DurationText:
                    case PjField.pjTaskBaseline10DurationText:
                        if (prj.ShowEstimatedDuration)
                        {
                            // Zero minutes in the estimated unit, so the text carries the estimate
                            // marker.
                            defaultField = MSPDurationUtilities.ConvertDurationMinutesToDurationString(0, pjDurationEstimated, prj);
                        }
                        else
                        {
                            // Zero minutes in the plain unit, used when the project hides
                            // estimates. With days as the default unit this asks the formatter for
                            // zero days.
                            defaultField = MSPDurationUtilities.ConvertDurationMinutesToDurationString(0, pjDuration, prj);
                        }
                        // Ends the baseline duration section. Only the unit changes between its
                        // branches; the minute count is zero in both.
                        break;
                    // The custom, enterprise and variance durations here always use the plain unit
                    // and ignore ShowEstimatedDuration.
                    case PjField.pjTaskStartVariance:
                    // Start and finish variance sit with the custom durations. Unlike the duration
                    // variance above, they never take the estimated unit, whatever
                    // ShowEstimatedDuration says.
                    case PjField.pjTaskFinishVariance:
                    case PjField.pjTaskDuration1:
                    case PjField.pjTaskDuration2:
                    case PjField.pjTaskDuration3:
                    case PjField.pjTaskDuration4:
                    case PjField.pjTaskDuration5:
                    case PjField.pjTaskDuration6:
                    case PjField.pjTaskDuration7:
                    case PjField.pjTaskDuration8:
                    case PjField.pjTaskDuration9:
                    case PjField.pjTaskDuration10:
                    // The enterprise task durations and enterprise project durations are listed
                    // here and take the plain-unit zero if they pass the outer enterprise check.
                    case PjField.pjTaskEnterpriseDuration1:
                    case PjField.pjTaskEnterpriseDuration2:
                    case PjField.pjTaskEnterpriseDuration3:
                    case PjField.pjTaskEnterpriseDuration4:
                    case PjField.pjTaskEnterpriseDuration5:
                    case PjField.pjTaskEnterpriseDuration6:
                    case PjField.pjTaskEnterpriseDuration7:
                    case PjField.pjTaskEnterpriseDuration8:
                    case PjField.pjTaskEnterpriseDuration9:
                    case PjField.pjTaskEnterpriseDuration10:
                    case PjField.pjTaskEnterpriseProjectDuration1:
                    case PjField.pjTaskEnterpriseProjectDuration2:
                    case PjField.pjTaskEnterpriseProjectDuration3:
                    case PjField.pjTaskEnterpriseProjectDuration4:
                    case PjField.pjTaskEnterpriseProjectDuration5:
                    case PjField.pjTaskEnterpriseProjectDuration6:
                    case PjField.pjTaskEnterpriseProjectDuration7:
                    case PjField.pjTaskEnterpriseProjectDuration8:
                    case PjField.pjTaskEnterpriseProjectDuration9:
                    case PjField.pjTaskEnterpriseProjectDuration10:
                    // Resource custom durations 1 to 10 and the enterprise resource durations
                    // share the task rule: zero in the project's default unit, with no estimate
                    // marker.
                    case PjField.pjResourceDuration1:
                    case PjField.pjResourceDuration2:
                    case PjField.pjResourceDuration3:
                    case PjField.pjResourceDuration4:
                    case PjField.pjResourceDuration5:
                    case PjField.pjResourceDuration6:
                    case PjField.pjResourceDuration7:
                    case PjField.pjResourceDuration8:
                    case PjField.pjResourceDuration9:
                    case PjField.pjResourceDuration10:
                    case PjField.pjResourceEnterpriseDuration1:
                    case PjField.pjResourceEnterpriseDuration2:
                    case PjField.pjResourceEnterpriseDuration3:
                    case PjField.pjResourceEnterpriseDuration4:
                    case PjField.pjResourceEnterpriseDuration5:
                    case PjField.pjResourceEnterpriseDuration6:
                    case PjField.pjResourceEnterpriseDuration7:
                    case PjField.pjResourceEnterpriseDuration8:
                    case PjField.pjResourceEnterpriseDuration9:
                    case PjField.pjResourceEnterpriseDuration10:
                        // Zero minutes formatted in the project's default duration unit, for
                        // example zero days when that unit is days.
                        defaultField = MSPDurationUtilities.ConvertDurationMinutesToDurationString(0, pjDuration, prj);
                        // Ends the plain zero-duration section. Changing the project's default
                        // unit changes the unit of every field in this list at once.
                        break;
                    // Task percent complete, percent work complete, the cost and schedule variance
                    // percentages and physical percent complete all start at zero percent.
                    case PjField.pjTaskPercentComplete:
                    case PjField.pjTaskPercentWorkComplete:
                    case PjField.pjTaskCVPercent:
                    case PjField.pjTaskSVPercent:
                    case PjField.pjTaskPhysicalPercentComplete:
                    // Peak units is formatted here as zero percent, whereas the maximum units of a
                    // resource further down is the fixed text "100%" and does not go through the
                    // culture.
                    case PjField.pjResourcePeakUnits:
                    case PjField.pjResourcePercentWorkComplete:
                        // Zero formatted with the "P" specifier in the current culture. The result
                        // is "0.00%" in en-US, while other cultures may place a space or a
                        // different decimal sign. It follows the machine's culture, not the
                        // project's.
                        defaultField = 0.ToString("P", CultureInfo.CurrentCulture);
                        // The "P" specifier multiplies by 100 before it formats, which makes no
                        // difference for zero. For comparison, 0.25 would give "25.00%" in en-US.
                        // Any non-zero default added here would have to be given as a fraction.
                        break;
                    // Every cost field starts at zero in the project's own currency format. The
                    // numeric-only entries are cost fields named only by their number.
                    case PjField.pjTaskCost:
                    // Task cost, baseline cost, actual and fixed cost and the earned value figures
                    // BCWP, BCWS, ACWP, SV and CV are all treated as money and start at zero.
                    case PjField.pjTaskBaselineCost:
                    case PjField.pjTaskActualCost:
                    case PjField.pjTaskFixedCost:
                    case PjField.pjTaskCostVariance:
                    case PjField.pjTaskRemainingCost:
                    case PjField.pjTaskBCWP:
                    case PjField.pjTaskBCWS:
                    case PjField.pjTaskSV:
                    case PjField.pjTaskCV:
                    case PjField.pjTaskCost1:
                    case PjField.pjTaskCost2:
                    case PjField.pjTaskCost3:
                    case PjField.pjTaskACWP:
                    case PjField.pjTaskOvertimeCost:
                    case PjField.pjTaskActualOvertimeCost:
                    case PjField.pjTaskRemainingOvertimeCost:
                    case PjField.pjTaskCost4:
                    case PjField.pjTaskCost5:
                    case PjField.pjTaskCost6:
                    case PjField.pjTaskCost7:
                    case PjField.pjTaskCost8:
                    case PjField.pjTaskCost9:
                    case PjField.pjTaskCost10:
                    case PjField.pjTaskVAC:
                    // The numeric labels are integers cast to PjField so that they can serve as
                    // case constants. C# allows an enum to hold a value that has no named member,
                    // so these compile even without a matching name.
                    case (PjField)188744160:
                    case PjField.pjTaskBaseline1Cost:
                    case (PjField)188744169:
                    case PjField.pjTaskBaseline2Cost:
                    case (PjField)188744180:
                    case PjField.pjTaskBaseline3Cost:
                    case (PjField)188744191:
                    case PjField.pjTaskBaseline4Cost:
                    case (PjField)188744202:
                    case PjField.pjTaskBaseline5Cost:
                    case (PjField)188744213:
                    // EAC and VAC are treated like the other cost fields and read zero in the
                    // project's currency.
                    case PjField.pjTaskEAC:
                    case PjField.pjTaskBaseline6Cost:
                    case (PjField)188744231:
                    case PjField.pjTaskBaseline7Cost:
                    case (PjField)188744242:
                    case PjField.pjTaskBaseline8Cost:
                    case (PjField)188744253:
                    case PjField.pjTaskBaseline9Cost:
                    case (PjField)188744264:
                    case PjField.pjTaskBaseline10Cost:
                    case (PjField)188744275:
                    // The enterprise task costs and enterprise project costs are listed here and
                    // give the currency zero if they pass the outer enterprise check.
                    case PjField.pjTaskEnterpriseCost1:
                    case PjField.pjTaskEnterpriseCost2:
                    case PjField.pjTaskEnterpriseCost3:
                    case PjField.pjTaskEnterpriseCost4:
                    case PjField.pjTaskEnterpriseCost5:
                    case PjField.pjTaskEnterpriseCost6:
                    case PjField.pjTaskEnterpriseCost7:
                    case PjField.pjTaskEnterpriseCost8:
                    case PjField.pjTaskEnterpriseCost9:
                    case PjField.pjTaskEnterpriseCost10:
                    case PjField.pjTaskEnterpriseProjectCost1:
                    case PjField.pjTaskEnterpriseProjectCost2:
                    case PjField.pjTaskEnterpriseProjectCost3:
                    case PjField.pjTaskEnterpriseProjectCost4:
                    case PjField.pjTaskEnterpriseProjectCost5:
                    case PjField.pjTaskEnterpriseProjectCost6:
                    case PjField.pjTaskEnterpriseProjectCost7:
                    case PjField.pjTaskEnterpriseProjectCost8:
                    case PjField.pjTaskEnterpriseProjectCost9:
                    case PjField.pjTaskEnterpriseProjectCost10:
                    // Resource costs start here. Cost per use reads the currency zero, unlike the
                    // standard and overtime rates further down, which use fixed per-hour text.
                    case PjField.pjResourceActualCost:
                    case PjField.pjResourceCost:
                    case PjField.pjResourceBaselineCost:
                    case PjField.pjResourceCostPerUse:
                    case PjField.pjResourceRemainingCost:
                    case PjField.pjResourceCostVariance:
                    case PjField.pjResourceOvertimeCost:
                    case PjField.pjResourceActualOvertimeCost:
                    case PjField.pjResourceRemainingOvertimeCost:
                    case PjField.pjResourceBCWS:
                    case PjField.pjResourceBCWP:
                    case PjField.pjResourceACWP:
                    case PjField.pjResourceSV:
                    case PjField.pjResourceCost1:
                    case PjField.pjResourceCost2:
                    case PjField.pjResourceCost3:
                    case PjField.pjResourceCost4:
                    case PjField.pjResourceCost5:
                    case PjField.pjResourceCost6:
                    case PjField.pjResourceCost7:
                    case PjField.pjResourceCost8:
                    case PjField.pjResourceCost9:
                    case PjField.pjResourceCost10:
                    case PjField.pjResourceCV:
                    case PjField.pjResourceVAC:
                    // Resource baseline costs 1 to 10 and the enterprise resource costs complete
                    // the money group.
                    case PjField.pjResourceBaseline1Cost:
                    case PjField.pjResourceBaseline2Cost:
                    case PjField.pjResourceBaseline3Cost:
                    case PjField.pjResourceBaseline4Cost:
                    case PjField.pjResourceBaseline5Cost:
                    case PjField.pjResourceBaseline6Cost:
                    case PjField.pjResourceBaseline7Cost:
                    case PjField.pjResourceBaseline8Cost:
                    case PjField.pjResourceBaseline9Cost:
                    case PjField.pjResourceBaseline10Cost:
                    case PjField.pjResourceEnterpriseCost1:
                    case PjField.pjResourceEnterpriseCost2:
                    case PjField.pjResourceEnterpriseCost3:
                    case PjField.pjResourceEnterpriseCost4:
                    case PjField.pjResourceEnterpriseCost5:
                    case PjField.pjResourceEnterpriseCost6:
                    case PjField.pjResourceEnterpriseCost7:
                    case PjField.pjResourceEnterpriseCost8:
                    case PjField.pjResourceEnterpriseCost9:
                    case PjField.pjResourceEnterpriseCost10:
                        // The project formats the zero, so its symbol, position and decimal places
                        // apply rather than the .NET culture.
                        defaultField = prj.GetCurrencyString(0);
                        // Ends the cost section. GetCurrencyString is called on the project each
                        // time, so a change to the project's currency settings shows up in the
                        // next result.
                        break;
                    // Work fields start at zero, like durations, but are measured in hours rather
                    // than the default duration unit.
                    case PjField.pjTaskWork:
                    // Baseline, actual, remaining, overtime and regular work all start at zero
                    // hours, and the numbered baseline work fields follow the same rule.
                    case PjField.pjTaskBaselineWork:
                    case PjField.pjTaskActualWork:
                    case PjField.pjTaskWorkVariance:
                    case PjField.pjTaskRemainingWork:
                    case PjField.pjTaskOvertimeWork:
                    case PjField.pjTaskActualOvertimeWork:
                    case PjField.pjTaskRemainingOvertimeWork:
                    case PjField.pjTaskRegularWork:
                    case PjField.pjTaskBaseline1Work:
                    case PjField.pjTaskBaseline2Work:
                    case PjField.pjTaskBaseline3Work:
                    case PjField.pjTaskBaseline4Work:
                    case PjField.pjTaskBaseline5Work:
                    case PjField.pjTaskBaseline6Work:
                    case PjField.pjTaskBaseline7Work:
                    case PjField.pjTaskBaseline8Work:
                    case PjField.pjTaskBaseline9Work:
                    case PjField.pjTaskBaseline10Work:
                    // The protected actual work and protected actual overtime work fields are
                    // included, so they read zero hours like the unprotected forms.
                    case PjField.pjTaskActualWorkProtected:
                    case PjField.pjTaskActualOvertimeWorkProtected:
                    // Resource work fields begin here and follow the task rule: zero, always in
                    // hours, whatever the project's default duration unit.
                    case PjField.pjResourceWork:
                    case PjField.pjResourceActualWork:
                    case PjField.pjResourceBaselineWork:
                    case PjField.pjResourceOvertimeWork:
                    case PjField.pjResourceRemainingWork:
                    case PjField.pjResourceWorkVariance:
                    case PjField.pjResourceRegularWork:
                    case PjField.pjResourceActualOvertimeWork:
                    case PjField.pjResourceRemainingOvertimeWork:
                    case PjField.pjResourceBaseline1Work:
                    case PjField.pjResourceBaseline2Work:
                    case PjField.pjResourceBaseline3Work:
                    case PjField.pjResourceBaseline4Work:
                    case PjField.pjResourceBaseline5Work:
                    case PjField.pjResourceBaseline6Work:
                    case PjField.pjResourceBaseline7Work:
                    case PjField.pjResourceBaseline8Work:
                    case PjField.pjResourceBaseline9Work:
                    case PjField.pjResourceBaseline10Work:
                    // The resource's protected actual work fields close the work group.
                    case PjField.pjResourceActualWorkProtected:
                    case PjField.pjResourceActualOvertimeWorkProtected:
                        // The unit is fixed to hours, so a project whose default duration unit is
                        // days still shows zero work in hours.
                        defaultField = MSPDurationUtilities.ConvertDurationMinutesToDurationString(0, PjFormatUnit.pjHours, prj);
                        // The formatter takes minutes as input, so a non-zero work default would
                        // have to be converted first. For example, 2 hours would be passed as 120
                        // minutes with pjHours as the unit.
                        break;
                    // Custom number fields, the objects count, the earned value indices CPI, SPI
                    // and TCPI, and the deliverable type all read "0" for a new item.
                    case PjField.pjTaskNumber1:
                    case PjField.pjTaskNumber2:
                    case PjField.pjTaskNumber3:
                    case PjField.pjTaskNumber4:
                    case PjField.pjTaskNumber5:
                    // The objects count sits among the custom numbers, so a task with no embedded
                    // objects reads "0".
                    case PjField.pjTaskObjects:
                    case PjField.pjTaskNumber6:
                    case PjField.pjTaskNumber7:
                    case PjField.pjTaskNumber8:
                    case PjField.pjTaskNumber9:
                    case PjField.pjTaskNumber10:
                    case PjField.pjTaskNumber11:
                    case PjField.pjTaskNumber12:
                    case PjField.pjTaskNumber13:
                    case PjField.pjTaskNumber14:
                    case PjField.pjTaskNumber15:
                    case PjField.pjTaskNumber16:
                    case PjField.pjTaskNumber17:
                    case PjField.pjTaskNumber18:
                    case PjField.pjTaskNumber19:
                    case PjField.pjTaskNumber20:
                    // CPI, SPI and TCPI are ratios, but here they share the plain "0" of the
                    // number fields rather than the percent or currency format.
                    case PjField.pjTaskCPI:
                    case PjField.pjTaskSPI:
                    case PjField.pjTaskTCPI:
                    // Enterprise task numbers 1 to 40 are listed here and give "0" if they pass
                    // the outer enterprise check. The enterprise project numbers, by contrast, sit
                    // in the "No" section.
                    case PjField.pjTaskEnterpriseNumber1:
                    case PjField.pjTaskEnterpriseNumber2:
                    case PjField.pjTaskEnterpriseNumber3:
                    case PjField.pjTaskEnterpriseNumber4:
                    case PjField.pjTaskEnterpriseNumber5:
                    case PjField.pjTaskEnterpriseNumber6:
                    case PjField.pjTaskEnterpriseNumber7:
                    case PjField.pjTaskEnterpriseNumber8:
                    case PjField.pjTaskEnterpriseNumber9:
                    case PjField.pjTaskEnterpriseNumber10:
                    case PjField.pjTaskEnterpriseNumber11:
                    case PjField.pjTaskEnterpriseNumber12:
                    case PjField.pjTaskEnterpriseNumber13:
                    case PjField.pjTaskEnterpriseNumber14:
                    case PjField.pjTaskEnterpriseNumber15:
                    case PjField.pjTaskEnterpriseNumber16:
                    case PjField.pjTaskEnterpriseNumber17:
                    case PjField.pjTaskEnterpriseNumber18:
                    case PjField.pjTaskEnterpriseNumber19:
                    case PjField.pjTaskEnterpriseNumber20:
                    case PjField.pjTaskEnterpriseNumber21:
                    case PjField.pjTaskEnterpriseNumber22:
                    case PjField.pjTaskEnterpriseNumber23:
                    case PjField.pjTaskEnterpriseNumber24:
                    case PjField.pjTaskEnterpriseNumber25:
                    case PjField.pjTaskEnterpriseNumber26:
                    case PjField.pjTaskEnterpriseNumber27:
                    case PjField.pjTaskEnterpriseNumber28:
                    case PjField.pjTaskEnterpriseNumber29:
                    case PjField.pjTaskEnterpriseNumber30:
                    case PjField.pjTaskEnterpriseNumber31:
                    case PjField.pjTaskEnterpriseNumber32:
                    case PjField.pjTaskEnterpriseNumber33:
                    case PjField.pjTaskEnterpriseNumber34:
                    case PjField.pjTaskEnterpriseNumber35:
                    case PjField.pjTaskEnterpriseNumber36:
                    case PjField.pjTaskEnterpriseNumber37:
                    case PjField.pjTaskEnterpriseNumber38:
                    case PjField.pjTaskEnterpriseNumber39:
                    case PjField.pjTaskEnterpriseNumber40:
                    // The deliverable type joins the number group, so it reads "0" rather than a
                    // descriptive word.
                    case PjField.pjTaskDeliverableType:
                    // Resource numbers begin with the objects count and run through custom numbers
                    // 1 to 20 and enterprise resource numbers 1 to 40.
                    case PjField.pjResourceObjects:
                    case PjField.pjResourceNumber1:
                    case PjField.pjResourceNumber2:
                    case PjField.pjResourceNumber3:
                    case PjField.pjResourceNumber4:
                    case PjField.pjResourceNumber5:
                    case PjField.pjResourceNumber6:
                    case PjField.pjResourceNumber7:
                    case PjField.pjResourceNumber8:
                    case PjField.pjResourceNumber9:
                    case PjField.pjResourceNumber10:
                    case PjField.pjResourceNumber11:
                    case PjField.pjResourceNumber12:
                    case PjField.pjResourceNumber13:
                    case PjField.pjResourceNumber14:
                    case PjField.pjResourceNumber15:
                    case PjField.pjResourceNumber16:
                    case PjField.pjResourceNumber17:
                    case PjField.pjResourceNumber18:
                    case PjField.pjResourceNumber19:
                    case PjField.pjResourceNumber20:
                    case PjField.pjResourceEnterpriseNumber1:
                    case PjField.pjResourceEnterpriseNumber2:
                    case PjField.pjResourceEnterpriseNumber3:
                    case PjField.pjResourceEnterpriseNumber4:
                    case PjField.pjResourceEnterpriseNumber5:
                    case PjField.pjResourceEnterpriseNumber6:
                    case PjField.pjResourceEnterpriseNumber7:
                    case PjField.pjResourceEnterpriseNumber8:
                    case PjField.pjResourceEnterpriseNumber9:
                    case PjField.pjResourceEnterpriseNumber10:
                    case PjField.pjResourceEnterpriseNumber11:
                    case PjField.pjResourceEnterpriseNumber12:
                    case PjField.pjResourceEnterpriseNumber13:
                    case PjField.pjResourceEnterpriseNumber14:
                    case PjField.pjResourceEnterpriseNumber15:
                    case PjField.pjResourceEnterpriseNumber16:
                    case PjField.pjResourceEnterpriseNumber17:
                    case PjField.pjResourceEnterpriseNumber18:
                    case PjField.pjResourceEnterpriseNumber19:
                    case PjField.pjResourceEnterpriseNumber20:
                    case PjField.pjResourceEnterpriseNumber21:
                    case PjField.pjResourceEnterpriseNumber22:
                    case PjField.pjResourceEnterpriseNumber23:
                    case PjField.pjResourceEnterpriseNumber24:
                    case PjField.pjResourceEnterpriseNumber25:
                    case PjField.pjResourceEnterpriseNumber26:
                    case PjField.pjResourceEnterpriseNumber27:
                    case PjField.pjResourceEnterpriseNumber28:
                    case PjField.pjResourceEnterpriseNumber29:
                    case PjField.pjResourceEnterpriseNumber30:
                    case PjField.pjResourceEnterpriseNumber31:
                    case PjField.pjResourceEnterpriseNumber32:
                    case PjField.pjResourceEnterpriseNumber33:
                    case PjField.pjResourceEnterpriseNumber34:
                    case PjField.pjResourceEnterpriseNumber35:
                    case PjField.pjResourceEnterpriseNumber36:
                    case PjField.pjResourceEnterpriseNumber37:
                    case PjField.pjResourceEnterpriseNumber38:
                    case PjField.pjResourceEnterpriseNumber39:
                    case PjField.pjResourceEnterpriseNumber40:
                        // The plain number zero. ToString uses the current culture, which does not
                        // change "0".
                        defaultField = 0.ToString();
                        // Unlike the percent group, no format specifier is used, so the result has
                        // no decimal places and no group separators.
                        break;
                    // Identifiers, WBS and outline values start at 1, matching the first item in a
                    // new project.
                    case PjField.pjTaskWBS:
                    // Task ID, unique ID, index and outline level read "1". The same "1" is used
                    // for the WBS code and the outline number, which are text fields.
                    case PjField.pjTaskID:
                    case PjField.pjTaskOutlineLevel:
                    case PjField.pjTaskUniqueID:
                    case PjField.pjTaskOutlineNumber:
                    case PjField.pjTaskIndex:
                    // Resource ID, unique ID and index also read "1", like the task identifiers.
                    case PjField.pjResourceID:
                    case PjField.pjResourceUniqueID:
                    case PjField.pjResourceIndex:
                        // "1" is the same in any culture.
                        defaultField = 1.ToString();
                        // Ends the identifier section. Every field in it gives the same text, so
                        // nothing here depends on the project.
                        break;
                    // The start depends on the scheduling direction. Forward scheduling starts at
                    // the project start; backward scheduling puts the task at the end of the
                    // project.
                    case PjField.pjTaskStart:
                    // Start text and scheduled start share the task Start rule, so the three start
                    // fields always give the same text.
                    case PjField.pjTaskStartText:
                    case PjField.pjTaskScheduledStart:
                        // ScheduleFromStart decides both this case and the Finish case below, so a
                        // new task's start and finish always come from the same scheduling
                        // direction.
                        if (prj.ScheduleFromStart)
                        {
                            // ProjectStart is converted through ToString, so the text follows the
                            // current culture's date format and not the project's date format.
                            defaultField = prj.ProjectStart.ToString();
                        }
                        else
                        {
                            // Scheduling from finish, the start is one working day before the
                            // project finish, measured on the project calendar. Nonworking time is
                            // skipped, so a Monday finish can give the previous Friday.
                            defaultField = MSPProjectExtensions.GetApplication(prj).DateSubtract((DateTime)prj.ProjectFinish, prj.Calendar.MinutesPerDay(), prj.Calendar);
                        }
                        // Ends the Start section. Forward and backward branches use different
                        // sources: the project start as plain text, or a date worked out on the
                        // project calendar.
                        break;
                    // Mirrors the start. Forward scheduling ends one working day after the project
                    // start; backward scheduling ends at the project finish.
                    case PjField.pjTaskFinish:
                    // Finish text and scheduled finish share the task Finish rule, so the three
                    // finish fields always agree.
                    case PjField.pjTaskFinishText:
                    case PjField.pjTaskScheduledFinish:
                        // If MinutesPerDay returns 480 for an 8-hour calendar, the finish is the
                        // project start plus 480 working minutes on that calendar, which puts a
                        // start at the beginning of a working day at the end of that same day.
                        if (prj.ScheduleFromStart)
                        {
                            // MinutesPerDay of the project calendar is the length of one working
                            // day, so a new task spans one day on that calendar.
                            defaultField = MSPProjectExtensions.GetApplication(prj).DateAdd((DateTime)prj.ProjectStart, prj.Calendar.MinutesPerDay(), prj.Calendar);
                        }
                        else
                        {
                            // Same culture-dependent conversion as the project start above.
                            defaultField = prj.ProjectFinish.ToString();
                        }
                        // Ends the Finish section. Together with the Start case, a forward project
                        // gives a one-day task beginning at the project start, and a backward
                        // project gives a one-day task ending at the project finish.
                        break;
                    // Task and resource project fields both read prj.Name at call time, so
                    // renaming the project changes the result of later calls.
                    case PjField.pjTaskProject:
                    case PjField.pjResourceProject:
                        // Both tasks and resources report the project they belong to by its name.
                        defaultField = prj.Name;
                        // Ends the project name section. If the name is empty, the result is empty
                        // too, just as if no case had matched.
                        break;
                    // Fixed-cost accrual on tasks and baselines, and resource accrual, all take
                    // the project's default fixed-cost accrual.
                    case PjField.pjTaskFixedCostAccrual:
                    // The unnumbered baseline and baselines 1 to 10 all use the project's default
                    // accrual rather than a stored baseline value.
                    case PjField.pjTaskBaselineFixedCostAccrual:
                    case PjField.pjTaskBaseline1FixedCostAccrual:
                    case PjField.pjTaskBaseline2FixedCostAccrual:
                    case PjField.pjTaskBaseline3FixedCostAccrual:
                    case PjField.pjTaskBaseline4FixedCostAccrual:
                    case PjField.pjTaskBaseline5FixedCostAccrual:
                    case PjField.pjTaskBaseline6FixedCostAccrual:
                    case PjField.pjTaskBaseline7FixedCostAccrual:
                    case PjField.pjTaskBaseline8FixedCostAccrual:
                    case PjField.pjTaskBaseline9FixedCostAccrual:
                    case PjField.pjTaskBaseline10FixedCostAccrual:
                    // Resource accrual uses the project's fixed-cost accrual setting too, so
                    // changing that setting changes the default for resources as well as tasks.
                    case PjField.pjResourceAccrueAt:
                        // A setting outside these three leaves the default empty.
                        switch (prj.DefaultFixedCostAccrual)
                        {
                            // Each accrual value maps to a fixed English word rather than a text
                            // read from the application.
                            case PjAccrueAt.pjStart:
                                defaultField = "Start";
                                break;
                            case PjAccrueAt.pjEnd:
                                defaultField = "End";
                                break;
                            case PjAccrueAt.pjProrated:
                                defaultField = "Prorated";
                                break;
                        }
                        // This break ends the outer case. The breaks inside the nested switch only
                        // leave that nested switch, so removing this one would stop the code from
                        // compiling.
                        break;
                    case PjField.pjTaskCalendarGuid:
                    // Calendar and deliverable GUID fields share one fixed text. No GUID is
                    // generated or read from the project.
                    case PjField.pjTaskDeliverableGuid:
                        // The all-zero GUID string, shown when no calendar or deliverable is
                        // linked.
                        defaultField = "00000000-0000-0000-0000-000000000000";
                        // Ends the GUID section. The result is the same for every project.
                        break;
                    // Resource rates are zero per hour, with the hour label chosen by the
                    // project's hour label setting.
                    case PjField.pjResourceStandardRate:
                    // Standard and overtime rates both use the hour label setting below, so the
                    // two fields always give the same text.
                    case PjField.pjResourceOvertimeRate:
                        // The setting is cast to MSPHourLabelDisplay, so the two enums must keep
                        // matching values. A value with no case leaves the default empty.
                        switch ((MSPHourLabelDisplay)prj.HourLabelDisplay)
                        {
                            // The short label gives the shortest suffix.
                            case MSPHourLabelDisplay.displayShort:
                                // The currency text here is the fixed string shown and does not go
                                // through GetCurrencyString like the cost fields do.
                                defaultField = "$0.00/h";
                                // The rate amount is not read from any resource or project value.
                                // Only the suffix changes with the project's setting.
                                break;
                            case MSPHourLabelDisplay.displayMiddle:
                                defaultField = "$0.00/hr";
                                break;
                            // The long label member is spelled displaylong in MSPHourLabelDisplay
                            // and must be written that way here.
                            case MSPHourLabelDisplay.displaylong:
                                defaultField = "$0.00/hour";
                                break;
                        }
                        // Ends the outer rate case after the nested switch. As with accrual, the
                        // inner breaks alone do not leave the outer switch.
                        break;
                    // The task calendar field gives the fixed word "None" rather than the project
                    // calendar's name, which only the resource base calendar uses.
                    case PjField.pjTaskCalendar:
                        // A new task has no task calendar of its own.
                        defaultField = "None";
                        break;
                    // Status is a fixed word and does not read any project date or progress.
                    case PjField.pjTaskStatus:
                        // A task with no progress is reported as not yet started.
                        defaultField = "Future Task";
                        break;
                    // The task type follows prj.DefaultTaskType, so a project set to fixed work
                    // gives "Fixed Work" for every new task.
                    case PjField.pjTaskType:
                        // Follows the project's default task type. Any other value leaves the
                        // default empty.
                        switch (prj.DefaultTaskType)
                        {
                            // Each of the three task types maps to a fixed English phrase.
                            case PjTaskFixedType.pjFixedUnits:
                                defaultField = "Fixed Units";
                                break;
                            case PjTaskFixedType.pjFixedDuration:
                                defaultField = "Fixed Duration";
                                break;
                            case PjTaskFixedType.pjFixedWork:
                                defaultField = "Fixed Work";
                                break;
                        }
                        // Ends the outer task type case after the nested switch.
                        break;
                    // Earned value method reads the project's default, unlike the other earned
                    // value fields, which are numbers or currency.
                    case PjField.pjTaskEarnedValueMethod:
                        // Only these two earned value methods give text. Any other value leaves
                        // the default empty. Both checks run, but at most one can match.
                        if (prj.DefaultEarnedValueMethod == 0)
                            defaultField = "% Complete";
                        // The first check compares against the literal 0, which C# converts
                        // implicitly to any enum type, so no cast is needed there. This second
                        // check names the enum member explicitly.
                        if (prj.DefaultEarnedValueMethod == PjEarnedValueMethod.pjPhysicalPercentComplete)
                            defaultField = "Physical % Complete";
                        // Ends the earned value method case. When neither check matches, the empty
                        // default stays.
                        break;
                    // The constraint type depends only on ScheduleFromStart, not on the task type
                    // or any date.
                    case PjField.pjTaskConstraintType:
                        // The constraint follows the scheduling direction: forward scheduling
                        // places tasks as early as possible, backward scheduling as late as
                        // possible.
                        if (prj.ScheduleFromStart)
                        {
                            // Pairs with the forward Start case, which places the task at the
                            // project start.
                            defaultField = "As Soon As Possible";
                        }
                        else
                        {
                            // Pairs with the backward Finish case, which places the task at the
                            // project finish.
                            defaultField = "As Late As Possible";
                        }
                        // Ends the constraint type section. One of its two branches always runs,
                        // so this field never gives the empty default.
                        break;
                    // Level delay is the only field that uses the elapsed unit chosen by the
                    // switch on DefaultDurationUnits at the top of the method.
                    case PjField.pjTaskLevelDelay:
                        // Level delay is zero in the elapsed form of the default unit, because
                        // leveling delay counts calendar time.
                        defaultField = MSPDurationUtilities.ConvertDurationMinutesToDurationString(0, pjElaspsed, prj);
                        // Ends the level delay case. With minutes as the default unit, the elapsed
                        // minutes form is passed with zero minutes.
                        break;
                    // Effort-driven is the only yes/no field here that reads a project setting.
                    // The others in the "Yes" and "No" sections are fixed.
                    case PjField.pjTaskEffortDriven:
                        // Effort-driven follows the project default. The text is fixed English,
                        // like the other yes/no fields.
                        if (prj.DefaultEffortDriven)
                        {
                            // Yes when the project makes new tasks effort-driven.
                            defaultField = "Yes";
                        }
                        else
                        {
                            // No when the project setting is off.
                            defaultField = "No";
                        }
                        break;
                    // Priority is a fixed string rather than a formatted number, so it does not
                    // depend on culture or on any project setting.
                    case PjField.pjTaskPriority:
                        // The fixed middle priority given to a new task.
                        defaultField = "500";
                        break;
                    // Actual duration sits outside the baseline group, so it ignores
                    // ShowEstimatedDuration and never carries the estimate marker.
                    case PjField.pjTaskActualDuration:
                        // Actual duration is zero in the plain unit and ignores the
                        // estimated-duration setting.
                        defaultField = MSPDurationUtilities.ConvertDurationMinutesToDurationString(0, pjDuration, prj);
                        // Ends the actual duration case. A project whose default unit is weeks
                        // gives zero weeks here.
                        break;
                    // Early and late dates do not depend on the scheduling direction. Early dates
                    // come from the project start, late dates from the project finish.
                    case PjField.pjTaskEarlyStart:
                        // Uses the same culture-dependent conversion as the forward-scheduled
                        // start, so for a forward project the early start equals the Start text.
                        defaultField = prj.ProjectStart.ToString();
                        break;
                    // Early finish matches the forward-scheduled Finish text whatever the
                    // scheduling direction, because it always counts from the project start.
                    case PjField.pjTaskEarlyFinish:
                        // One working day after the project start on the project calendar, the
                        // same as a forward-scheduled finish.
                        defaultField = MSPProjectExtensions.GetApplication(prj).DateAdd((DateTime)prj.ProjectStart, prj.Calendar.MinutesPerDay(), prj.Calendar);
                        // Ends the early finish case. The application object is fetched again on
                        // each call through MSPProjectExtensions.GetApplication.
                        break;
                    // Late start matches the backward-scheduled Start text whatever the scheduling
                    // direction, because it always counts back from the project finish.
                    case PjField.pjTaskLateStart:
                        // One working day before the project finish on the project calendar, the
                        // same as a backward-scheduled start.
                        defaultField = MSPProjectExtensions.GetApplication(prj).DateSubtract((DateTime)prj.ProjectFinish, prj.Calendar.MinutesPerDay(), prj.Calendar);
                        break;
                    case PjField.pjTaskLateFinish:
                        // Late finish equals the backward-scheduled finish text and uses the same
                        // culture-dependent conversion.
                        defaultField = prj.ProjectFinish.ToString();
                        break;
                    // The task mode text depends only on NewTasksCreatedAsManual, not on the
                    // scheduling direction.
                    case PjField.pjTaskManual:
                        // Follows whether the project creates new tasks as manually scheduled.
                        if (prj.NewTasksCreatedAsManual)
                        {
                            // Text used when new tasks start as manually scheduled.
                            defaultField = "Manually Scheduled";
                        }
                        else
                        {
                            // Text used when new tasks are scheduled automatically.
                            defaultField = "Auto Scheduled";
                        }
                        break;
                    // Scheduled duration sits in its own case, so it stays in the plain unit even
                    // when the Duration case above takes the estimated unit.
                    case PjField.pjTaskScheduledDuration:
                        // Scheduled duration is one working day, as for Duration, but always in
                        // the plain unit: HoursPerDay 8 gives 480 minutes.
                        defaultField = MSPDurationUtilities.ConvertDurationMinutesToDurationString((int)(prj.Calendar.HoursPerDay() * 60), pjDuration, prj);
                        // Ends the scheduled duration case. With HoursPerDay 10 it passes 600
                        // minutes.
                        break;
                    // Unlike the task calendar, which gives "None", the resource base calendar
                    // takes the project calendar's name.
                    case PjField.pjResourceBaseCalendar:
                        // A new resource uses the project's own calendar as its base calendar.
                        defaultField = prj.Calendar.Name;
                        break;
                    // Maximum units is fixed text, while peak units goes through the percent
                    // format of the current culture.
                    case PjField.pjResourceMaxUnits:
                        // Full-time availability. The text is fixed and is not formatted through
                        // the culture.
                        defaultField = "100%";
                        break;
                    // The workgroup is the fixed word "Default" and does not read any project
                    // setting.
                    case PjField.pjResourceWorkgroup:
                        defaultField = "Default";
                        break;
                    // The resource type is fixed and does not read any project setting.
                    case PjField.pjResourceType:
                        // New resources are work resources rather than material or cost resources.
                        defaultField = "Work";
                        break;
                    // The enterprise unique ID gives the text of -1 rather than the "1" used for
                    // the other resource identifiers.
                    case PjField.pjResourceEnterpriseUniqueID:
                        // -1 marks a resource that has no enterprise identity. It is built with
                        // ToString, so it follows the current culture's negative sign.
                        defaultField = (-1).ToString();
                        break;
                    // The booking type is a fixed word and does not read any project setting.
                    case PjField.pjResourceBookingType:
                        // A new resource booking is committed rather than proposed.
                        defaultField = "Committed";
                        // Last case in the switch. A new field belongs in a case above this point,
                        // with its own break.
                        break;
                }

            }

            // Every path reaches this return. When nothing matched, the empty string set at the
            // start comes back.
            return defaultField;
        }
    
        #endregion

        #endregion Static
        #endregion
        #endregion ============================== METHODS
    }
}
