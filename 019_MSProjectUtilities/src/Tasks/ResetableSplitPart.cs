/*
 * Copies a split part's start and finish into settable properties so they can be saved and used
 * later.
 */
using System;
using Microsoft.Office.Interop.MSProject;

namespace MSProjectUtilities.Tasks
{
    public class ResetableSplitPart
    {
        public DateTime SavedStart { get; set; }
        public DateTime SavedFinish { get; set; }

        public static ResetableSplitPart FromSplitPart(SplitPart part)
        {
            if (part != null)
            {
                return new ResetableSplitPart
                {
                    SavedStart = part.Start,
                    SavedFinish = part.Finish
                };
            }

            // A null part gives null rather than an empty instance, so callers must check the
            // result.
            return null;
        }
    }
}
