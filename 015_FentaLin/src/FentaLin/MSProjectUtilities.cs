/*
 * Reads a completion percentage from a Microsoft Project task through NetOffice. The caller
 * chooses which field holds the value: one of the three built-in percent fields or one of the
 * custom Number1 to Number20 fields. The value read is clamped to the range 0 to 100, and a null
 * task is reported as 0.
 */
using NetOffice.MSProjectApi;
using NetOffice.MSProjectApi.Enums;

namespace FentaLin
{
    public class MSProjectUtilities
    {
        /// <summary>
        /// Gets the percent complete of a task depending on the percent complete field chosen.
        /// </summary>
        /// <param name="t"></param>
        /// <param name="pctCompleteField"></param>
        /// <returns></returns>
        public static double GetTaskPercentComplete(NetOffice.MSProjectApi.Task t, PjPercentCompleteField pctCompleteField)
        {
            // A null task returns 0 at once instead of throwing.
            if (t != null)
            {
                double pctComplete;
                switch (pctCompleteField)
                {
                    case PjPercentCompleteField.PctComplete:
                        // The built-in percent fields go through their text form and double.Parse,
                        // which uses the current culture. Text that does not parse as a number
                        // there throws FormatException.
                        pctComplete = double.Parse(t.PercentComplete.ToString());
                        break;
                    case PjPercentCompleteField.PhysicalPctComplete:
                        pctComplete = double.Parse(t.PhysicalPercentComplete.ToString());
                        break;
                    case PjPercentCompleteField.PctWorkComplete:
                        pctComplete = double.Parse(t.PercentWorkComplete.ToString());
                        break;
                    case PjPercentCompleteField.Number1:
                        // The custom Number fields are read directly as doubles and can hold any
                        // value. The clamp below brings that value into range.
                        pctComplete = t.Number1;
                        break;
                    case PjPercentCompleteField.Number2:
                        pctComplete = t.Number2;
                        break;
                    case PjPercentCompleteField.Number3:
                        pctComplete = t.Number3;
                        break;
                    case PjPercentCompleteField.Number4:
                        pctComplete = t.Number4;
                        break;
                    case PjPercentCompleteField.Number5:
                        pctComplete = t.Number5;
                        break;
                    case PjPercentCompleteField.Number6:
                        pctComplete = t.Number6;
                        break;
                    case PjPercentCompleteField.Number7:
                        pctComplete = t.Number7;
                        break;
                    case PjPercentCompleteField.Number8:
                        pctComplete = t.Number8;
                        break;
                    case PjPercentCompleteField.Number9:
                        pctComplete = t.Number9;
                        break;
                    case PjPercentCompleteField.Number10:
                        pctComplete = t.Number10;
                        break;
                    case PjPercentCompleteField.Number11:
                        pctComplete = t.Number11;
                        break;
                    case PjPercentCompleteField.Number12:
                        pctComplete = t.Number12;
                        break;
                    case PjPercentCompleteField.Number13:
                        pctComplete = t.Number13;
                        break;
                    case PjPercentCompleteField.Number14:
                        pctComplete = t.Number14;
                        break;
                    case PjPercentCompleteField.Number15:
                        pctComplete = t.Number15;
                        break;
                    case PjPercentCompleteField.Number16:
                        pctComplete = t.Number16;
                        break;
                    case PjPercentCompleteField.Number17:
                        pctComplete = t.Number17;
                        break;
                    case PjPercentCompleteField.Number18:
                        pctComplete = t.Number18;
                        break;
                    case PjPercentCompleteField.Number19:
                        pctComplete = t.Number19;
                        break;
                    case PjPercentCompleteField.Number20:
                        pctComplete = t.Number20;
                        break;
                    default:
                        // Any field choice without a case falls back to the standard percent
                        // complete.
                        pctComplete = double.Parse(t.PercentComplete.ToString());
                        break;
                }
                // For example, a Number5 value of 125 returns 100, -3 returns 0 and 42.5 passes
                // through unchanged.
                if (pctComplete > 100)
                {
                    pctComplete = 100;
                }
                if (pctComplete < 0)
                {
                    pctComplete = 0;
                }
                return pctComplete;
            }
            else
            {
                return 0;
            }
        }
    }
}
