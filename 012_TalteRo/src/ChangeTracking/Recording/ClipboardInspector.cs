/*
 * Inspects the current clipboard through the WPF Clipboard API and keeps no state of its own. One
 * method lists the format names on offer. The other two apply heuristics, one over those format
 * names and one over the Unicode text, to guess whether the copy came from a project task table.
 */
using System;
using System.Linq;

namespace TalteRo.ChangeTracking.Recording
{
    internal static class ClipboardInspector
    {
        public static string[] GetClipboardFormats()
        {
            global::System.Windows.IDataObject data = global::System.Windows.Clipboard.GetDataObject();
            if (data == null)
            {
                return Array.Empty<string>();
            }
            return data.GetFormats();
        }
        /// <summary>
        /// Returns true when any format name contains any indicator as a case-insensitive
        /// substring, so a plain "HTML Format" entry alone is enough.
        /// </summary>
        public static bool LooksLikeMsProjectTaskRowCopy()
        {
            global::System.Windows.IDataObject data = global::System.Windows.Clipboard.GetDataObject();
            if (data == null)
            {
                return false;
            }
            string[] formats = data.GetFormats();

            string[] strongIndicators = new[]
            {
                "MSProject",
                "Microsoft Project",
                "MS Project",
                "Office Drawing Shape Format",
                "HTML Format"
            };

            return formats.Any(f => strongIndicators.Any(si => f.IndexOf(si, StringComparison.OrdinalIgnoreCase) >= 0));
        }
        public static bool LooksLikeProjectTaskText()
        {
            if (!global::System.Windows.Clipboard.ContainsText(global::System.Windows.TextDataFormat.UnicodeText))
            {
                return false;
            }
            string text = global::System.Windows.Clipboard.GetText(global::System.Windows.TextDataFormat.UnicodeText);
            string[] lines = text.Split(new[] { "\r\n", "\n" }, StringSplitOptions.RemoveEmptyEntries);
            if (lines.Length < 1)
            {
                return false;
            }
            // A tab on the first line marks tab-separated columns. For example, "Task\t5 days"
            // passes, and "days" then matches anywhere in the whole text, not only in the first
            // line.
            if (lines[0].Contains('\t') == false)
            {
                return false;
            }
            string[] headers = { "days", "hrs", "wks" };
            return headers.Any(h => text.IndexOf(h, StringComparison.OrdinalIgnoreCase) >= 0);
        }
    }
}
