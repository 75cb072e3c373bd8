/*
 * Maps a Project baseline selector to the task field identifiers for that baseline. The single
 * static method fills a list in a fixed order and returns it as an array. It uses no instance
 * state of the partial class, so it can be called without creating or disposing a helper. Each
 * branch repeats the same field sequence with that baseline's own enum members, differing only in
 * the number in each member name. A selector outside the handled cases produces an empty array
 * rather than an error.
 */
using System;
using System.Collections.Generic;
using Microsoft.Office.Interop.MSProject;

namespace MSProjectUtilities
{
    public partial class MSPFieldHelper : IMSPFieldHelper, IDisposable
    {
        /// <summary>
        /// Each call allocates a new list and array, so callers may change the result without
        /// affecting later calls. The entries are only identifiers from the
        /// Microsoft.Office.Interop.MSProject enums. No Project application or document is touched
        /// here.
        /// </summary>
        public static PjField[] GetBaselineFields(PjBaselines baselineNum)
        {
            // Identifiers are kept in insertion order, and that order is exactly what the caller
            // sees in the returned array.
            var fields = new List<PjField>();

            // There is no default branch, so a PjBaselines value not listed below matches nothing
            // and leaves the list empty.
            switch (baselineNum)
            {
                // The unnumbered baseline comes first. Its sequence is cost, deliverable finish,
                // deliverable start, duration text, finish, a raw-valued field, fixed cost
                // accrual, start and work. The later branches keep this same order, so a named
                // entry at a given position refers to the matching kind of field for whichever
                // baseline was requested.
                case PjBaselines.pjBaseline:
                    fields.Add(PjField.pjTaskBaselineCost);
                    fields.Add(PjField.pjTaskBaselineDeliverableFinish);
                    fields.Add(PjField.pjTaskBaselineDeliverableStart);
                    fields.Add(PjField.pjTaskBaselineDurationText);
                    fields.Add(PjField.pjTaskBaselineFinish);
                    // A numeric value is cast straight to PjField here instead of using a named
                    // member. C# does not check that a cast integer is a defined enum member, so
                    // this value is passed along unchanged. Each branch carries its own such
                    // number at this same position.
                    fields.Add((PjField)188744160);
                    fields.Add(PjField.pjTaskBaselineFixedCostAccrual);
                    fields.Add(PjField.pjTaskBaselineStart);
                    fields.Add(PjField.pjTaskBaselineWork);
                    fields.Add(PjField.pjTaskBaselineWork);
                    break;
                // Baselines 1 through 10 follow the pattern above, with the baseline number placed
                // in each member name. For example, pjBaseline3 yields pjTaskBaseline3Cost first
                // and pjTaskBaseline3Work last.
                case PjBaselines.pjBaseline1:
                    fields.Add(PjField.pjTaskBaseline1Cost);
                    fields.Add(PjField.pjTaskBaseline1DeliverableFinish);
                    fields.Add(PjField.pjTaskBaseline1DeliverableStart);
                    fields.Add(PjField.pjTaskBaseline1DurationText);
                    fields.Add(PjField.pjTaskBaseline1Finish);
                    fields.Add((PjField)188744169);
                    fields.Add(PjField.pjTaskBaseline1FixedCostAccrual);
                    fields.Add(PjField.pjTaskBaseline1Start);
                    fields.Add(PjField.pjTaskBaseline1Work);
                    fields.Add(PjField.pjTaskBaseline1Work);
                    break;
                case PjBaselines.pjBaseline2:
                    fields.Add(PjField.pjTaskBaseline2Cost);
                    fields.Add(PjField.pjTaskBaseline2DeliverableFinish);
                    fields.Add(PjField.pjTaskBaseline2DeliverableStart);
                    fields.Add(PjField.pjTaskBaseline2DurationText);
                    fields.Add(PjField.pjTaskBaseline2Finish);
                    fields.Add((PjField)188744180);
                    fields.Add(PjField.pjTaskBaseline2FixedCostAccrual);
                    fields.Add(PjField.pjTaskBaseline2Start);
                    fields.Add(PjField.pjTaskBaseline2Work);
                    fields.Add(PjField.pjTaskBaseline2Work);
                    break;
                case PjBaselines.pjBaseline3:
                    fields.Add(PjField.pjTaskBaseline3Cost);
                    fields.Add(PjField.pjTaskBaseline3DeliverableFinish);
                    fields.Add(PjField.pjTaskBaseline3DeliverableStart);
                    fields.Add(PjField.pjTaskBaseline3DurationText);
                    fields.Add(PjField.pjTaskBaseline3Finish);
                    fields.Add((PjField)188744191);
                    fields.Add(PjField.pjTaskBaseline3FixedCostAccrual);
                    fields.Add(PjField.pjTaskBaseline3Start);
                    fields.Add(PjField.pjTaskBaseline3Work);
                    fields.Add(PjField.pjTaskBaseline3Work);
                    break;
                case PjBaselines.pjBaseline4:
                    fields.Add(PjField.pjTaskBaseline4Cost);
                    fields.Add(PjField.pjTaskBaseline4DeliverableFinish);
                    fields.Add(PjField.pjTaskBaseline4DeliverableStart);
                    fields.Add(PjField.pjTaskBaseline4DurationText);
                    fields.Add(PjField.pjTaskBaseline4Finish);
                    fields.Add((PjField)188744202);
                    fields.Add(PjField.pjTaskBaseline4FixedCostAccrual);
                    fields.Add(PjField.pjTaskBaseline4Start);
                    fields.Add(PjField.pjTaskBaseline4Work);
                    fields.Add(PjField.pjTaskBaseline4Work);
                    break;
                case PjBaselines.pjBaseline5:
                    fields.Add(PjField.pjTaskBaseline5Cost);
                    fields.Add(PjField.pjTaskBaseline5DeliverableFinish);
                    fields.Add(PjField.pjTaskBaseline5DeliverableStart);
                    fields.Add(PjField.pjTaskBaseline5DurationText);
                    fields.Add(PjField.pjTaskBaseline5Finish);
                    fields.Add((PjField)188744213);
                    fields.Add(PjField.pjTaskBaseline5FixedCostAccrual);
                    fields.Add(PjField.pjTaskBaseline5Start);
                    fields.Add(PjField.pjTaskBaseline5Work);
                    fields.Add(PjField.pjTaskBaseline5Work);
                    break;
                case PjBaselines.pjBaseline6:
                    fields.Add(PjField.pjTaskBaseline6Cost);
                    fields.Add(PjField.pjTaskBaseline6DeliverableFinish);
                    fields.Add(PjField.pjTaskBaseline6DeliverableStart);
                    fields.Add(PjField.pjTaskBaseline6DurationText);
                    fields.Add(PjField.pjTaskBaseline6Finish);
                    fields.Add((PjField)188744231);
                    fields.Add(PjField.pjTaskBaseline6FixedCostAccrual);
                    fields.Add(PjField.pjTaskBaseline6Start);
                    fields.Add(PjField.pjTaskBaseline6Work);
                    fields.Add(PjField.pjTaskBaseline6Work);
                    break;
                case PjBaselines.pjBaseline7:
                    fields.Add(PjField.pjTaskBaseline7Cost);
                    fields.Add(PjField.pjTaskBaseline7DeliverableFinish);
                    fields.Add(PjField.pjTaskBaseline7DeliverableStart);
                    fields.Add(PjField.pjTaskBaseline7DurationText);
                    fields.Add(PjField.pjTaskBaseline7Finish);
                    fields.Add((PjField)188744242);
                    fields.Add(PjField.pjTaskBaseline7FixedCostAccrual);
                    fields.Add(PjField.pjTaskBaseline7Start);
                    fields.Add(PjField.pjTaskBaseline7Work);
                    fields.Add(PjField.pjTaskBaseline7Work);
                    break;
                case PjBaselines.pjBaseline8:
                    fields.Add(PjField.pjTaskBaseline8Cost);
                    fields.Add(PjField.pjTaskBaseline8DeliverableFinish);
                    fields.Add(PjField.pjTaskBaseline8DeliverableStart);
                    fields.Add(PjField.pjTaskBaseline8DurationText);
                    fields.Add(PjField.pjTaskBaseline8Finish);
                    fields.Add((PjField)188744253);
                    fields.Add(PjField.pjTaskBaseline8FixedCostAccrual);
                    fields.Add(PjField.pjTaskBaseline8Start);
                    fields.Add(PjField.pjTaskBaseline8Work);
                    fields.Add(PjField.pjTaskBaseline8Work);
                    break;
                case PjBaselines.pjBaseline9:
                    fields.Add(PjField.pjTaskBaseline9Cost);
                    fields.Add(PjField.pjTaskBaseline9DeliverableFinish);
                    fields.Add(PjField.pjTaskBaseline9DeliverableStart);
                    fields.Add(PjField.pjTaskBaseline9DurationText);
                    fields.Add(PjField.pjTaskBaseline9Finish);
                    fields.Add((PjField)188744264);
                    fields.Add(PjField.pjTaskBaseline9FixedCostAccrual);
                    fields.Add(PjField.pjTaskBaseline9Start);
                    fields.Add(PjField.pjTaskBaseline9Work);
                    fields.Add(PjField.pjTaskBaseline9Work);
                    break;
                // This is the highest selector handled. Any other value reaches the end of the
                // switch with nothing added.
                case PjBaselines.pjBaseline10:
                    fields.Add(PjField.pjTaskBaseline10Cost);
                    fields.Add(PjField.pjTaskBaseline10DeliverableFinish);
                    fields.Add(PjField.pjTaskBaseline10DeliverableStart);
                    fields.Add(PjField.pjTaskBaseline10DurationText);
                    fields.Add(PjField.pjTaskBaseline10Finish);
                    fields.Add((PjField)188744275);
                    fields.Add(PjField.pjTaskBaseline10FixedCostAccrual);
                    fields.Add(PjField.pjTaskBaseline10Start);
                    fields.Add(PjField.pjTaskBaseline10Work);
                    fields.Add(PjField.pjTaskBaseline10Work);
                    break;
            }

            // ToArray copies the list into a new array. An unmatched selector therefore returns a
            // zero-length array, never null, and callers can iterate it without a null check.
            return fields.ToArray();
            
        }
    }
}
