/*
 * Formats a task dependency's lag, held as whole minutes, as text for a WPF binding, and turns lag
 * text the user types back into a short string with a unit suffix. Convert chooses the unit from
 * the dependency's LagType and scales the minutes to it. It puts an e before the label for elapsed
 * units and a ? after it for estimated ones. ConvertBack checks the text with IsLagValid, reads
 * the unit with GetParsedLagType and the number with GetParsedLagValue, then writes the two
 * together again. When the unit text is not recognised, GetDefaultLagType supplies the project's
 * default duration unit. In both directions the converter parameter must be an MSPTaskDependency.
 */
using MibeTra.Models;
using CyraVik.Common.TextServices;
using MSProjectUtilities;
using System;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Data;
using MSProject = Microsoft.Office.Interop.MSProject;
using MSPU = MSProjectUtilities;

namespace MibeTra.Converters
{
    /// <summary>
    /// Both methods take the dependency from the converter parameter, not from the bound value; the
    /// bound value carries only the lag itself.
    /// </summary>
    public class MSPDependencyFormattedLagConverter : IValueConverter
    {
        /// <summary>
        /// Builds the text as number, then separator, then label, then optional markers; the label
        /// text comes from DescriptionAttr on the matching label-display value.
        /// </summary>
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // A parameter of any other type makes this cast throw InvalidCastException, and a null
            // parameter throws when Dependency is read.
            MSProject.TaskDependency dependency = ((MSPTaskDependency)parameter).Dependency;
            // The bound value must be a boxed int; unboxing a long, a double or a string here
            // throws.
            int lagValue = (int)value;
            // With no dependency there is no LagType to choose a unit from, so the method falls
            // through and returns an empty string.
            if (dependency != null)
            {
                string lagTypeLabel;
                // The active project is read only so that it can be passed to
                // ConvertMinutesToPrjDuration for the day, week and month units.
                MSProject.Project project = dependency.GetApplication().ActiveProject;
                // The separator is empty, so the number and the label are written with nothing
                // between them.
                string lagSeparator = string.Empty;
                switch (dependency.LagType)
                {
                    // Minutes need no scaling, so the stored value is shown as it is; for example,
                    // 45 shows as 45 followed by the minute label.
                    case MSProject.PjFormatUnit.pjMinutes:
                        lagTypeLabel = MSPU.MSPMinuteLabelDisplay.displayMiddle.DescriptionAttr();
                        return $"{lagValue}{lagSeparator}{lagTypeLabel}";
                    case MSProject.PjFormatUnit.pjHours:
                        lagTypeLabel = MSPU.MSPHourLabelDisplay.displayMiddle.DescriptionAttr();
                        // Dividing by 60.0 keeps the fraction, so 90 minutes shows as 1.5 hours.
                        // The same holds for every hours case below.
                        return $"{(lagValue / 60.0).ToString(System.Globalization.CultureInfo.InvariantCulture)}{lagSeparator}{lagTypeLabel}";
                    // Days, weeks and months are not divided here; the conversion from minutes is
                    // left to ConvertMinutesToPrjDuration, which is given the project along with
                    // the target unit.
                    case MSProject.PjFormatUnit.pjDays:
                        lagTypeLabel = MSPU.MSPDayLabelDisplay.displayMiddle.DescriptionAttr();
                        return $"{MSPU.MSPDurationUtilities.ConvertMinutesToPrjDuration(lagValue, MSPU.MSPDurationType.Days, project)}{lagSeparator}{lagTypeLabel}";
                    case MSProject.PjFormatUnit.pjWeeks:
                        lagTypeLabel = MSPU.MSPWeekLabelDisplay.displayMiddle.DescriptionAttr();
                        return $"{MSPU.MSPDurationUtilities.ConvertMinutesToPrjDuration(lagValue, MSPU.MSPDurationType.Weeks, project)}{lagSeparator}{lagTypeLabel}";
                    case MSProject.PjFormatUnit.pjMonths:
                        lagTypeLabel = MSPU.MSPMonthLabelDisplay.displayMiddle.DescriptionAttr();
                        return $"{MSPU.MSPDurationUtilities.ConvertMinutesToPrjDuration(lagValue, MSPU.MSPDurationType.Months, project)}{lagSeparator}{lagTypeLabel}";
                    // Elapsed units are formatted the same way as their working-time units, with
                    // an e written between the number and the label.
                    case MSProject.PjFormatUnit.pjElapsedMinutes:
                        lagTypeLabel = MSPU.MSPMinuteLabelDisplay.displayMiddle.DescriptionAttr();
                        return $"{lagValue}{lagSeparator}e{lagTypeLabel}";
                    case MSProject.PjFormatUnit.pjElapsedHours:
                        lagTypeLabel = MSPU.MSPHourLabelDisplay.displayMiddle.DescriptionAttr();
                        return $"{(lagValue / 60.0).ToString(System.Globalization.CultureInfo.InvariantCulture)}{lagSeparator}e{lagTypeLabel}";
                    case MSProject.PjFormatUnit.pjElapsedDays:
                        lagTypeLabel = MSPU.MSPDayLabelDisplay.displayMiddle.DescriptionAttr();
                        // The elapsed day, week and month cases pass an extra true argument to
                        // ConvertMinutesToPrjDuration; apart from that and the e marker, they
                        // match the plain cases.
                        return $"{MSPU.MSPDurationUtilities.ConvertMinutesToPrjDuration(lagValue, MSPU.MSPDurationType.Days, project, true)}{lagSeparator}e{lagTypeLabel}";
                    case MSProject.PjFormatUnit.pjElapsedWeeks:
                        lagTypeLabel = MSPU.MSPWeekLabelDisplay.displayMiddle.DescriptionAttr();
                        return $"{MSPU.MSPDurationUtilities.ConvertMinutesToPrjDuration(lagValue, MSPU.MSPDurationType.Weeks, project, true)}{lagSeparator}e{lagTypeLabel}";
                    case MSProject.PjFormatUnit.pjElapsedMonths:
                        lagTypeLabel = MSPU.MSPMonthLabelDisplay.displayMiddle.DescriptionAttr();
                        return $"{MSPU.MSPDurationUtilities.ConvertMinutesToPrjDuration(lagValue, MSPU.MSPDurationType.Months, project, true)}{lagSeparator}e{lagTypeLabel}";
                    // The estimated cases are the same as the plain ones with a ? appended; for
                    // example, 90 minutes with pjHoursEstimated shows as 1.5, then the hour label,
                    // then ?.
                    case MSProject.PjFormatUnit.pjMinutesEstimated:
                        lagTypeLabel = MSPU.MSPMinuteLabelDisplay.displayMiddle.DescriptionAttr();
                        return $"{lagValue}{lagSeparator}{lagTypeLabel}?";
                    case MSProject.PjFormatUnit.pjHoursEstimated:
                        lagTypeLabel = MSPU.MSPHourLabelDisplay.displayMiddle.DescriptionAttr();
                        return $"{(lagValue / 60.0).ToString(System.Globalization.CultureInfo.InvariantCulture)}{lagSeparator}{lagTypeLabel}?";
                    case MSProject.PjFormatUnit.pjDaysEstimated:
                        lagTypeLabel = MSPU.MSPDayLabelDisplay.displayMiddle.DescriptionAttr();
                        return $"{MSPU.MSPDurationUtilities.ConvertMinutesToPrjDuration(lagValue, MSPU.MSPDurationType.Days, project)}{lagSeparator}{lagTypeLabel}?";
                    case MSProject.PjFormatUnit.pjWeeksEstimated:
                        lagTypeLabel = MSPU.MSPWeekLabelDisplay.displayMiddle.DescriptionAttr();
                        return $"{MSPU.MSPDurationUtilities.ConvertMinutesToPrjDuration(lagValue, MSPU.MSPDurationType.Weeks, project)}{lagSeparator}{lagTypeLabel}?";
                    case MSProject.PjFormatUnit.pjMonthsEstimated:
                        lagTypeLabel = MSPU.MSPMonthLabelDisplay.displayMiddle.DescriptionAttr();
                        return $"{MSPU.MSPDurationUtilities.ConvertMinutesToPrjDuration(lagValue, MSPU.MSPDurationType.Months, project)}{lagSeparator}{lagTypeLabel}?";
                    case MSProject.PjFormatUnit.pjElapsedMinutesEstimated:
                        lagTypeLabel = MSPU.MSPMinuteLabelDisplay.displayMiddle.DescriptionAttr();
                        return $"{lagValue}{lagSeparator}e{lagTypeLabel}?";
                    case MSProject.PjFormatUnit.pjElapsedHoursEstimated:
                        lagTypeLabel = MSPU.MSPHourLabelDisplay.displayMiddle.DescriptionAttr();
                        return $"{(lagValue / 60.0).ToString(System.Globalization.CultureInfo.InvariantCulture)}{lagSeparator}e{lagTypeLabel}?";
                    case MSProject.PjFormatUnit.pjElapsedDaysEstimated:
                        lagTypeLabel = MSPU.MSPDayLabelDisplay.displayMiddle.DescriptionAttr();
                        // The extra parentheses around the call do not change the result; this
                        // case formats the same way as the other elapsed estimated cases.
                        return $"{(MSPU.MSPDurationUtilities.ConvertMinutesToPrjDuration(lagValue, MSPU.MSPDurationType.Days, project, true))}{lagSeparator}e{lagTypeLabel}?";
                    case MSProject.PjFormatUnit.pjElapsedWeeksEstimated:
                        lagTypeLabel = MSPU.MSPWeekLabelDisplay.displayMiddle.DescriptionAttr();
                        return $"{MSPU.MSPDurationUtilities.ConvertMinutesToPrjDuration(lagValue, MSPU.MSPDurationType.Weeks, project, true)}{lagSeparator}e{lagTypeLabel}?";
                    case MSProject.PjFormatUnit.pjElapsedMonthsEstimated:
                        lagTypeLabel = MSPU.MSPMonthLabelDisplay.displayMiddle.DescriptionAttr();
                        return $"{MSPU.MSPDurationUtilities.ConvertMinutesToPrjDuration(lagValue, MSPU.MSPDurationType.Months, project, true)}{lagSeparator}e{lagTypeLabel}?";

                    // Any LagType not listed above, including pjPercent, prints the raw value with
                    // a percent sign, so 50 shows as "50%".
                    default:
                        return $"{lagValue}%";
                }
            }
            return string.Empty;
        }

        /// <summary>
        /// Returns normalised lag text, not minutes: typed text such as "3 days?" becomes "3d?",
        /// using the short suffixes that GetParsedLagType accepts.
        /// </summary>
        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            string lagValue = (string)value;
            // Here the project comes from the dependency's From task, while Convert uses the
            // application's active project; if there is no project, the result is an empty string.
            MSProject.Project project = ((MSPTaskDependency)parameter).Dependency.From.ProjectObject();
            // Validation comes before both parsers, so GetParsedLagValue only ever receives text
            // that passed IsLagValid.
            if (project != null && IsLagValid(lagValue))
            {
                // GetParsedLagType returns an int, and it is cast back to the enum here; unit text
                // it does not recognise has already been replaced by the project's default unit.
                MSProject.PjFormatUnit lagType = (MSProject.PjFormatUnit)GetParsedLagType(lagValue, project);
                // The number is read separately from the unit, so "2.5 eh" gives lagDuration 2.5
                // and lagType pjElapsedHours.
                double lagDuration = GetParsedLagValue(lagValue);
                switch (lagType)
                {
                    case MSProject.PjFormatUnit.pjMinutes:
                        // For example, "90 min" is written back as "90m".
                        lagValue = lagDuration + "m";
                        break;

                    case MSProject.PjFormatUnit.pjMinutesEstimated:
                        lagValue = $"{lagDuration}m?";
                        break;

                    case MSProject.PjFormatUnit.pjHours:
                        lagValue = lagDuration + "h";
                        break;

                    case MSProject.PjFormatUnit.pjHoursEstimated:
                        lagValue = $"{lagDuration}h?";
                        break;

                    case MSProject.PjFormatUnit.pjDays:
                        lagValue = lagDuration + "d";
                        break;

                    case MSProject.PjFormatUnit.pjDaysEstimated:
                        lagValue = $"{lagDuration}d?";
                        break;

                    case MSProject.PjFormatUnit.pjWeeks:
                        lagValue = lagDuration + "w";
                        break;

                    case MSProject.PjFormatUnit.pjWeeksEstimated:
                        lagValue = $"{lagDuration}w?";
                        break;

                    case MSProject.PjFormatUnit.pjMonths:
                        // Months use "mo" rather than "m", because GetParsedLagType reads a bare
                        // "m" as minutes.
                        lagValue = lagDuration + "mo";
                        break;

                    case MSProject.PjFormatUnit.pjMonthsEstimated:
                        lagValue = $"{lagDuration}mo?";
                        break;

                    // The e goes before the unit letter, in the same order as the e-prefixed keys
                    // in GetParsedLagType's table.
                    case MSProject.PjFormatUnit.pjElapsedMinutes:
                        lagValue = $"{lagDuration}em";
                        break;

                    case MSProject.PjFormatUnit.pjElapsedMinutesEstimated:
                        lagValue = $"{lagDuration}em?";
                        break;

                    case MSProject.PjFormatUnit.pjElapsedHours:
                        lagValue = $"{lagDuration}eh";
                        break;

                    case MSProject.PjFormatUnit.pjElapsedHoursEstimated:
                        lagValue = $"{lagDuration}eh?";
                        break;

                    case MSProject.PjFormatUnit.pjElapsedDays:
                        lagValue = $"{lagDuration}ed";
                        break;

                    case MSProject.PjFormatUnit.pjElapsedDaysEstimated:
                        lagValue = $"{lagDuration}ed?";
                        break;

                    case MSProject.PjFormatUnit.pjElapsedWeeks:
                        lagValue = $"{lagDuration}ew";
                        break;

                    case MSProject.PjFormatUnit.pjElapsedWeeksEstimated:
                        lagValue = $"{lagDuration}ew?";
                        break;

                    case MSProject.PjFormatUnit.pjElapsedMonths:
                        lagValue = $"{lagDuration}emo";
                        break;

                    case MSProject.PjFormatUnit.pjElapsedMonthsEstimated:
                        lagValue = $"{lagDuration}emo?";
                        break;

                    // A percent lag keeps the % sign, which GetParsedLagType maps back to
                    // pjPercent.
                    case MSProject.PjFormatUnit.pjPercent:
                        lagValue = $"{lagDuration}%";
                        break;

                    default:
                        lagValue = string.Empty;
                        break;
                }

            }
            else
            {
                // Text that fails validation, or a dependency with no project, gives an empty
                // string.
                lagValue = string.Empty;
            }
            return lagValue;
        }
        /// <summary>
        /// Maps the project's default duration unit to the matching lag format unit. It returns
        /// pjDays when prj is null or when the unit is not one of the five listed, and returns the
        /// result as an int.
        /// </summary>
        private int GetDefaultLagType(MSProject.Project prj)
        {
            // pjDays is the starting value, and it is kept whenever no case below overwrites it.
            MSProject.PjFormatUnit lagType = MSProject.PjFormatUnit.pjDays;
            if (prj != null)
            {
                switch (prj.DefaultDurationUnits)
                {
                    case MSProject.PjUnit.pjMinute:
                        lagType = MSProject.PjFormatUnit.pjMinutes;
                        break;

                    case MSProject.PjUnit.pjHour:
                        lagType = MSProject.PjFormatUnit.pjHours;
                        break;

                    case MSProject.PjUnit.pjDay:
                        lagType = MSProject.PjFormatUnit.pjDays;
                        break;

                    case MSProject.PjUnit.pjWeek:
                        lagType = MSProject.PjFormatUnit.pjWeeks;
                        break;

                    case MSProject.PjUnit.pjMonthUnit:
                        lagType = MSProject.PjFormatUnit.pjMonths;
                        break;

                    // Any duration unit not listed leaves pjDays in place.
                    default:
                        break;
                }
            }
            return (int)lagType;
        }
        /// <summary>
        /// Gets the units type of the specified lag value.
        /// </summary>
        /// <param name="lagString"></param>
        /// <returns>An integer value indicating the format unit for the passed lag String</returns>
        private int GetParsedLagType(string lagString, MSProject.Project prj)
        {
            // Strips digits, dots, ASCII hyphens, U+2212 minus signs and whitespace, leaving only
            // the unit text, so "3 d" yields "d".
            string lagType = Regex.Replace(lagString, @"[\d.\-−\s]", string.Empty);
            // Every branch of the switch below assigns lagUnit, so this starting value is always
            // overwritten.
            MSProject.PjFormatUnit lagUnit = MSProject.PjFormatUnit.pjDays;
                // Lowercasing makes the match case-insensitive, so "Days" and "DAYS" both match
                // "days". The regex does not remove ?, so the estimated keys keep it.
                switch (lagType.ToLower())
                {
                    // A single "m" means minutes; months need "mo" or a longer form.
                    case "m":
                    case "min":
                    case "mins":
                    case "minute":
                    case "minutes":
                        lagUnit = MSProject.PjFormatUnit.pjMinutes;
                        break;
                    case "h":
                    case "hr":
                    case "hrs":
                    case "hour":
                    case "hours":
                        lagUnit = MSProject.PjFormatUnit.pjHours;
                        break;
                    case "d":
                    case "dy":
                    case "dys":
                    case "day":
                    case "days":
                        lagUnit = MSProject.PjFormatUnit.pjDays;
                        break;
                    case "w":
                    case "wk":
                    case "wks":
                    case "week":
                    case "weeks":
                        lagUnit = MSProject.PjFormatUnit.pjWeeks;
                        break;
                    case "mo":
                    case "mon":
                    case "month":
                    case "months":
                        lagUnit = MSProject.PjFormatUnit.pjMonths;
                        break;

                    case "m?":
                    case "min?":
                    case "mins?":
                    case "minute?":
                    case "minutes?":
                        lagUnit = MSProject.PjFormatUnit.pjMinutesEstimated;
                        break;
                    case "h?":
                    case "hr?":
                    case "hrs?":
                    case "hour?":
                    case "hours?":
                        lagUnit = MSProject.PjFormatUnit.pjHoursEstimated;
                        break;
                    case "d?":
                    case "dy?":
                    case "dys?":
                    case "day?":
                    case "days?":
                        lagUnit = MSProject.PjFormatUnit.pjDaysEstimated;
                        break;
                    case "w?":
                    case "wk?":
                    case "wks?":
                    case "week?":
                    case "weeks?":
                        lagUnit = MSProject.PjFormatUnit.pjWeeksEstimated;
                        break;
                    case "mo?":
                    case "mon?":
                    case "month?":
                    case "months?":
                        lagUnit = MSProject.PjFormatUnit.pjMonthsEstimated;
                        break;

                    // An e prefix selects elapsed units. Because whitespace has already been
                    // removed, "5 e d" is matched as "ed".
                    case "em":
                    case "emin":
                    case "emins":
                    case "eminute":
                    case "eminutes":
                        lagUnit = MSProject.PjFormatUnit.pjElapsedMinutes;
                        break;
                    case "eh":
                    case "ehr":
                    case "ehrs":
                    case "ehour":
                    case "ehours":
                        lagUnit = MSProject.PjFormatUnit.pjElapsedHours;
                        break;
                    case "ed":
                    case "edy":
                    case "edys":
                    case "eday":
                    case "edays":
                        lagUnit = MSProject.PjFormatUnit.pjElapsedDays;
                        break;
                    case "ew":
                    case "ewk":
                    case "ewks":
                    case "eweek":
                    case "eweeks":
                        lagUnit = MSProject.PjFormatUnit.pjElapsedWeeks;
                        break;
                    case "emo":
                    case "emon":
                    case "emonth":
                    case "emonths":
                        lagUnit = MSProject.PjFormatUnit.pjElapsedMonths;
                        break;

                    case "em?":
                    case "emin?":
                    case "emins?":
                    case "eminute?":
                    case "eminutes?":
                        lagUnit = MSProject.PjFormatUnit.pjElapsedMinutesEstimated;
                        break;
                    case "eh?":
                    case "ehr?":
                    case "ehrs?":
                    case "ehour?":
                    case "ehours?":
                        lagUnit = MSProject.PjFormatUnit.pjElapsedHoursEstimated;
                        break;
                    case "ed?":
                    case "edy?":
                    case "edys?":
                    case "eday?":
                    case "edays?":
                        lagUnit = MSProject.PjFormatUnit.pjElapsedDaysEstimated;
                        break;
                    case "ew?":
                    case "ewk?":
                    case "ewks?":
                    case "eweek?":
                    case "eweeks?":
                        lagUnit = MSProject.PjFormatUnit.pjElapsedWeeksEstimated;
                        break;
                    case "emo?":
                    case "emon?":
                    case "emonth?":
                    case "emonths?":
                        lagUnit = MSProject.PjFormatUnit.pjElapsedMonthsEstimated;
                        break;

                    // Only a bare "%" selects percent.
                    case "%":
                        lagUnit = MSProject.PjFormatUnit.pjPercent;
                        break;

                    // Unit text that is not in the table falls back to the project default,
                    // including the empty string left when only a number was typed. For example,
                    // "5" becomes "" and then pjHours if the project's default unit is hours.
                    default:
                        lagUnit = (MSProject.PjFormatUnit)GetDefaultLagType(prj);
                        break;
                }
            return (int)lagUnit;
        }
        /// <summary>
        /// Gets the lag value from the specified string
        /// </summary>
        /// <param name="lagString"></param>
        /// <returns>Double value representing the lag value</returns>
        private double GetParsedLagValue(string lagString)
        {
            // "0" is parsed when the text is blank, has more than one dot, or does not start with
            // a digit or a minus sign.
            string lagValueString = "0";
            if (!string.IsNullOrWhiteSpace(lagString))
            {
                // Dots are counted across the whole string, so "1.5.d" is read as 0.
                int dotCount = lagString.Count(x => x == '.');
                if (dotCount <= 1)
                {
                    // Only the first character is tested, so a minus sign is accepted only in the
                    // leading position.
                    bool nextCharIsMinus = IsMinus(lagString[0]);
                    if (char.IsDigit(lagString[0]) || nextCharIsMinus)
                    {
                        // Keeps digits, dots and minus signs wherever they appear and drops
                        // letters, spaces and ?; for example, "-2.5 ed?" becomes "-2.5".
                        lagValueString = new string(lagString.Where(c =>
                                                                    char.IsDigit(c) ||
                                                                    c == '.' ||
                                                                    IsMinus(c))
                                                                .ToArray());
                        // A number that ends in a dot is read as 0, so "5." gives 0 and not 5.
                        if (lagValueString.Last() == '.')
                        {
                            lagValueString = "0";
                        }
                        // The Unicode minus is turned into an ASCII hyphen, because the invariant
                        // culture's negative sign is the hyphen.
                        lagValueString = lagValueString.Replace('−', '-');
                    }
                }
            }
            // Parsing uses the invariant culture, so the dot is always the decimal separator.
            return double.Parse(lagValueString, System.Globalization.CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// Accepts text made of an optional leading minus, a number with at most one dot that does
        /// not end in a dot, and optional unit text that has no digits after its first letter.
        /// Returns false as soon as any check fails.
        /// </summary>
        private bool IsLagValid(string lagValue)
        {
            // This local function accepts the same two characters as the static IsMinus below.
            bool IsMinus(char c) => c == '-' || c == '−';

            bool validLag = true;
            int letterIndex = -1;
            if (string.IsNullOrWhiteSpace(lagValue))
            {
                return false;
            }
            // Only digits and dots are kept here, so this string is used just to check that a
            // number is present and how it ends.
            string lagDigitString = new string(lagValue.Where(c =>
                                                        char.IsDigit(c) ||
                                                        c == '.')
                                                        .ToArray());

            string lagUnitString = new string(lagValue.Where(c =>
                                                     char.IsLetter(c))
                                                     .ToArray());
            // Text with no digit and no dot, such as "d", is rejected.
            if (string.IsNullOrWhiteSpace(lagDigitString))
            {
                return false;
            }
            // More than one dot anywhere in the text is rejected, as in "1.2.3".
            int dotCount = lagValue.Count(x => x == '.');
            if (dotCount > 1)
            {
                return false;
            }
            // Because the check uses only the digit and dot characters, "5.", "5.d" and "5. d" are
            // all rejected.
            if (lagDigitString.Last() == '.')
            {
                return false;
            }
            // The text must start with a digit or a minus sign, so ".5" and " 5" are rejected.
            if (!char.IsDigit(lagValue[0]) && !IsMinus(lagValue[0]))
            {
                return false;
            }
            // A minus sign at any position after the first is rejected, so "5-3" fails.
            for (int i = 1; i < lagValue.Length; i++)
            {
                if (IsMinus(lagValue[i]))
                {
                    return false;
                }
            }
            // A leading minus must be followed directly by a digit, so "-", "- 5" and "-.5" all
            // fail.
            if (IsMinus(lagValue[0]))
            {
                if (lagValue.Length < 2 || !char.IsDigit(lagValue[1]))
                {
                    return false;
                }
            }
            // char.IsLetter accepts any Unicode letter, so the unit may begin with a letter
            // outside ASCII.
            for (int i = 0; i < lagValue.Length; i++)
            {
                if (char.IsLetter(lagValue[i]))
                {
                    letterIndex = i;
                    break;
                }
            }
            // No digit may come after the first letter: "2d3" fails while "3 days?" passes. Text
            // with no letters, such as "5", skips this check.
            if (letterIndex > -1)
            {
                for (int i = 0; i < lagValue.Length; i++)
                {
                    if (char.IsDigit(lagValue[i]) && i > letterIndex)
                    {
                        return false;
                    }
                }
            }
            // Reaching this line means every check above passed.
            return validLag;
        }

        /// <summary>
        /// GetParsedLagValue uses this method to recognise both the ASCII hyphen-minus and the
        /// Unicode minus sign (U+2212).
        /// </summary>
        internal static bool IsMinus(char c)
        {
            return c == '-' || c == '−';
        }
    }
}
