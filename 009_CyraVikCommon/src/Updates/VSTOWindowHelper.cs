/*
 * Decides whether a VSTO installer window reports success by searching its UI Automation tree for
 * the word "successfully". The public method repeatedly starts a depth-first walk from the
 * window's first child. The recursive helper checks each element's name, TextPattern text and
 * ValuePattern value, and sets a shared flag on a match.
 */
using System.Windows.Automation;
using System.Diagnostics;

namespace CyraVik.Common.Updates
{
    public class VSTOWindowHelper
    {
        /// <summary>
        /// Reads the VSTO installation window for certain text to determine proper installation.
        /// </summary>
        /// <param name="handle">Handle of VSTOInstaller process.</param>
        /// <returns>Completion status.</returns>
        public static VSTOInstallerWindowType GetVSTOInstallerWindowType(System.IntPtr handle)
        {
            // The handle must belong to a live window. The root element itself is never checked,
            // only its descendants.
            AutomationElement element = AutomationElement.FromHandle(handle);
            bool IsSuccessful = false;

            Stopwatch sw = new Stopwatch();
            sw.Start();

            // Keep looking for up to 5 seconds - make sure the automation element is found.
            // Automation finds the window element before it's text element so we need
            // enough time to go by to find it.
            int waitAtMostFor = 5;

            // The 5-second limit is only checked between full tree walks, so a single slow walk
            // can run past it.
            while (waitAtMostFor > sw.Elapsed.TotalSeconds)
            {
                AutomationElement node = TreeWalker.ControlViewWalker.GetFirstChild(element);
                GetNextAutomationElement(node, ref IsSuccessful);

                if (IsSuccessful)
                {
                    break;
                }
            }
            sw.Stop();

            if (!IsSuccessful)
            {
                return VSTOInstallerWindowType.Fail;
            }
            else
            {
                return VSTOInstallerWindowType.Updated;
            }
        }

        /// <summary>
        /// Visits elementNode, then its whole subtree, then each following sibling in turn; the
        /// walk carries on through the rest of the tree even after a match.
        /// </summary>
        private static void GetNextAutomationElement(AutomationElement elementNode, ref bool IsSuccessful)
        {
            while (elementNode != null)
            {
                var element = elementNode.Current.Name;
                // Matching is a case-sensitive ordinal substring test, so "Successfully" with a
                // capital S would not match.
                if (!string.IsNullOrWhiteSpace(element) && element.Contains("successfully")) IsSuccessful = true;

                TextPattern textPattern = null;
                object pattern;
                elementNode.TryGetCurrentPattern(TextPattern.Pattern, out pattern);
                if (pattern != null)
                {
                    textPattern = pattern as TextPattern;
                    if (textPattern != null)
                    {
                        // GetText(-1) returns the entire text range with no length limit.
                        var textPatternValue = textPattern.DocumentRange.GetText(-1);
                        if (!string.IsNullOrWhiteSpace(textPatternValue) && textPatternValue.Contains("successfully"))
                            IsSuccessful = true;
                    }
                }

                ValuePattern valuePattern = null;
                elementNode.TryGetCurrentPattern(ValuePattern.Pattern, out pattern);
                if (pattern != null)
                {
                    valuePattern = pattern as ValuePattern;
                    if (valuePattern != null)
                    {
                        var patternValue = valuePattern.Current.Value;
                        if (!string.IsNullOrWhiteSpace(patternValue) && patternValue.Contains("successfully"))
                            IsSuccessful = true;
                    }
                }
                if (elementNode != null)
                    GetNextAutomationElement(TreeWalker.ControlViewWalker.GetFirstChild(elementNode), ref IsSuccessful);

                elementNode = TreeWalker.ControlViewWalker.GetNextSibling(elementNode);
            }
        }
    }
}
