/*
 * Maps a field data kind and an entity kind to the ordered PjField constants that address that
 * kind's numbered slots in the Microsoft Project interop model. The one static method switches on
 * the data kind and tests the entity kind against pjTask, then against pjResource. It appends the
 * matching constants to a local list in ascending number order and returns that list as a new
 * array. Custom kinds and the first group of baseline kinds fill a list for either entity, while
 * the later baseline kinds fill one only for tasks. No state is kept between calls, no call order
 * is required, and no MSPFieldHelper instance is needed.
 */
using Microsoft.Office.Interop.MSProject;
using System.Collections.Generic;

namespace MSProjectUtilities
{
    //Contains field constants for Task/Assignment and Resource Objects 

    public partial class MSPFieldHelper : IMSPFieldHelper, System.IDisposable
    {
        /// <summary>
        /// Returns field constants based on field data type up to maximum available
        /// Project Server supports for custom fields.
        /// </summary>
        /// <param name="dataType">Field Data Type</param>
        /// <param name="entityType">Which Object does it belong to: Task or Resource</param>
        /// <returns>Field Constants that can be used to retrieve value for the field.</returns>
        public static PjField[] GetLocalFieldConstants(MSPFieldDataType dataType, PjFieldType entityType = PjFieldType.pjTask)
        {
            // Collects the constants for one data type and one entity kind. A call never mixes
            // task and resource slots, because entityType matches at most one of the two checks in
            // each case.
            List<PjField> fieldConstants = new List<PjField>();
            // Any dataType without a case here, and any entityType other than pjTask or
            // pjResource, adds nothing to the list, so the method returns an empty array rather
            // than throwing. Callers must handle a zero-length result.
            switch (dataType)
            {
                // Text has the most slots of any kind: thirty per entity. Every case fills the
                // list in slot order, so index i holds slot i + 1. For example, index 0 is Text1
                // and index 29 is Text30. Callers can rely on that position mapping.
                case MSPFieldDataType.Text:
                    // Task text slots 1 to 30. Keep them in ascending order, because callers may
                    // map a list position back to a slot number.
                    if (entityType == PjFieldType.pjTask)
                    {
                        // With the default entityType, a call that passes only
                        // MSPFieldDataType.Text reaches this block. A caller after text slot 7
                        // then reads index 6 of the result and gets pjTaskText7.
                        fieldConstants.Add(PjField.pjTaskText1);
                        fieldConstants.Add(PjField.pjTaskText2);
                        fieldConstants.Add(PjField.pjTaskText3);
                        fieldConstants.Add(PjField.pjTaskText4);
                        fieldConstants.Add(PjField.pjTaskText5);
                        fieldConstants.Add(PjField.pjTaskText6);
                        fieldConstants.Add(PjField.pjTaskText7);
                        fieldConstants.Add(PjField.pjTaskText8);
                        fieldConstants.Add(PjField.pjTaskText9);
                        fieldConstants.Add(PjField.pjTaskText10);
                        fieldConstants.Add(PjField.pjTaskText11);
                        fieldConstants.Add(PjField.pjTaskText12);
                        fieldConstants.Add(PjField.pjTaskText13);
                        fieldConstants.Add(PjField.pjTaskText14);
                        // At the middle of the task text block, index 14 holds slot 15. Inserting
                        // or removing a line anywhere above shifts every later index by one, which
                        // would send callers to the wrong slot.
                        fieldConstants.Add(PjField.pjTaskText15);
                        fieldConstants.Add(PjField.pjTaskText16);
                        fieldConstants.Add(PjField.pjTaskText17);
                        fieldConstants.Add(PjField.pjTaskText18);
                        fieldConstants.Add(PjField.pjTaskText19);
                        fieldConstants.Add(PjField.pjTaskText20);
                        fieldConstants.Add(PjField.pjTaskText21);
                        fieldConstants.Add(PjField.pjTaskText22);
                        fieldConstants.Add(PjField.pjTaskText23);
                        fieldConstants.Add(PjField.pjTaskText24);
                        fieldConstants.Add(PjField.pjTaskText25);
                        fieldConstants.Add(PjField.pjTaskText26);
                        fieldConstants.Add(PjField.pjTaskText27);
                        fieldConstants.Add(PjField.pjTaskText28);
                        fieldConstants.Add(PjField.pjTaskText29);
                        // After this line a pjTask call holds thirty entries. Control then reaches
                        // the resource check below, which is false for pjTask, so the list is
                        // returned with those thirty items unchanged.
                        fieldConstants.Add(PjField.pjTaskText30);
                    }
                    // This is a separate if rather than an else. The task check above cannot also
                    // match, so only one block runs for a given entityType.
                    if (entityType == PjFieldType.pjResource)
                    {
                        // Resource text slots 1 to 30, in the same order as the task list. The
                        // same index refers to the same slot number for either entity kind.
                        fieldConstants.Add(PjField.pjResourceText1);
                        // Index 1 of the resource text result. The resource block starts from an
                        // empty list, because the task block above added nothing for pjResource.
                        fieldConstants.Add(PjField.pjResourceText2);
                        fieldConstants.Add(PjField.pjResourceText3);
                        fieldConstants.Add(PjField.pjResourceText4);
                        fieldConstants.Add(PjField.pjResourceText5);
                        fieldConstants.Add(PjField.pjResourceText6);
                        fieldConstants.Add(PjField.pjResourceText7);
                        fieldConstants.Add(PjField.pjResourceText8);
                        fieldConstants.Add(PjField.pjResourceText9);
                        fieldConstants.Add(PjField.pjResourceText10);
                        fieldConstants.Add(PjField.pjResourceText11);
                        fieldConstants.Add(PjField.pjResourceText12);
                        fieldConstants.Add(PjField.pjResourceText13);
                        fieldConstants.Add(PjField.pjResourceText14);
                        fieldConstants.Add(PjField.pjResourceText15);
                        fieldConstants.Add(PjField.pjResourceText16);
                        fieldConstants.Add(PjField.pjResourceText17);
                        fieldConstants.Add(PjField.pjResourceText18);
                        fieldConstants.Add(PjField.pjResourceText19);
                        fieldConstants.Add(PjField.pjResourceText20);
                        fieldConstants.Add(PjField.pjResourceText21);
                        fieldConstants.Add(PjField.pjResourceText22);
                        fieldConstants.Add(PjField.pjResourceText23);
                        fieldConstants.Add(PjField.pjResourceText24);
                        fieldConstants.Add(PjField.pjResourceText25);
                        fieldConstants.Add(PjField.pjResourceText26);
                        fieldConstants.Add(PjField.pjResourceText27);
                        fieldConstants.Add(PjField.pjResourceText28);
                        fieldConstants.Add(PjField.pjResourceText29);
                        // The resource text list also stops at thirty, so results for the two
                        // entity kinds can be compared index by index without checking lengths
                        // first.
                        fieldConstants.Add(PjField.pjResourceText30);
                    }
                    // Ends the Text case. C# rejects a non-empty case section that falls through
                    // into the next label, so dropping this break fails to compile rather than
                    // mixing Number constants into the text result.
                    break;
                // Number slots number twenty per entity, so the returned array has length 20 for
                // pjTask or pjResource.
                case MSPFieldDataType.Number:
                    // The check is plain enum equality. A PjFieldType value that is neither pjTask
                    // nor pjResource, including one cast from an arbitrary integer, skips both
                    // blocks, and the Number case then yields a zero-length array.
                    if (entityType == PjFieldType.pjTask)
                    {
                        // Task number slots 1 to 20, in ascending order.
                        fieldConstants.Add(PjField.pjTaskNumber1);
                        fieldConstants.Add(PjField.pjTaskNumber2);
                        fieldConstants.Add(PjField.pjTaskNumber3);
                        fieldConstants.Add(PjField.pjTaskNumber4);
                        fieldConstants.Add(PjField.pjTaskNumber5);
                        fieldConstants.Add(PjField.pjTaskNumber6);
                        fieldConstants.Add(PjField.pjTaskNumber7);
                        fieldConstants.Add(PjField.pjTaskNumber8);
                        fieldConstants.Add(PjField.pjTaskNumber9);
                        // Index 9 holds number slot 10. The offset of one between index and slot
                        // number holds across the block because no slot is skipped.
                        fieldConstants.Add(PjField.pjTaskNumber10);
                        fieldConstants.Add(PjField.pjTaskNumber11);
                        fieldConstants.Add(PjField.pjTaskNumber12);
                        fieldConstants.Add(PjField.pjTaskNumber13);
                        fieldConstants.Add(PjField.pjTaskNumber14);
                        fieldConstants.Add(PjField.pjTaskNumber15);
                        fieldConstants.Add(PjField.pjTaskNumber16);
                        fieldConstants.Add(PjField.pjTaskNumber17);
                        fieldConstants.Add(PjField.pjTaskNumber18);
                        fieldConstants.Add(PjField.pjTaskNumber19);
                        // Closes the task number list at twenty entries. For example, requesting
                        // Number for pjTask and reading index 19 gives pjTaskNumber20.
                        fieldConstants.Add(PjField.pjTaskNumber20);
                    }
                    // Evaluated for every entityType that reaches the Number case. For pjTask it
                    // is false, so the twenty task entries already in the list form the whole
                    // result.
                    if (entityType == PjFieldType.pjResource)
                    {
                        // Resource number slots 1 to 20, in ascending order to match the task
                        // list.
                        fieldConstants.Add(PjField.pjResourceNumber1);
                        fieldConstants.Add(PjField.pjResourceNumber2);
                        fieldConstants.Add(PjField.pjResourceNumber3);
                        fieldConstants.Add(PjField.pjResourceNumber4);
                        fieldConstants.Add(PjField.pjResourceNumber5);
                        fieldConstants.Add(PjField.pjResourceNumber6);
                        fieldConstants.Add(PjField.pjResourceNumber7);
                        fieldConstants.Add(PjField.pjResourceNumber8);
                        fieldConstants.Add(PjField.pjResourceNumber9);
                        // Index 9 of the resource number result, mirroring the task block, where
                        // index 9 is pjTaskNumber10.
                        fieldConstants.Add(PjField.pjResourceNumber10);
                        fieldConstants.Add(PjField.pjResourceNumber11);
                        fieldConstants.Add(PjField.pjResourceNumber12);
                        fieldConstants.Add(PjField.pjResourceNumber13);
                        fieldConstants.Add(PjField.pjResourceNumber14);
                        fieldConstants.Add(PjField.pjResourceNumber15);
                        fieldConstants.Add(PjField.pjResourceNumber16);
                        fieldConstants.Add(PjField.pjResourceNumber17);
                        fieldConstants.Add(PjField.pjResourceNumber18);
                        fieldConstants.Add(PjField.pjResourceNumber19);
                        // Final resource number entry. A pjResource call returns twenty items with
                        // this one last.
                        fieldConstants.Add(PjField.pjResourceNumber20);
                    }
                    // Leaves the Number case. Without it the code would not compile, since the
                    // Flag label follows directly.
                    break;
                // Flag slots number twenty per entity, the same count as the number slots.
                case MSPFieldDataType.Flag:
                    // Same two-check shape as the Number case, so a Flag request returns either
                    // twenty constants or none, depending only on the entity kind.
                    if (entityType == PjFieldType.pjTask)
                    {
                        // Task flag slots 1 to 20, in ascending order.
                        fieldConstants.Add(PjField.pjTaskFlag1);
                        fieldConstants.Add(PjField.pjTaskFlag2);
                        fieldConstants.Add(PjField.pjTaskFlag3);
                        fieldConstants.Add(PjField.pjTaskFlag4);
                        fieldConstants.Add(PjField.pjTaskFlag5);
                        fieldConstants.Add(PjField.pjTaskFlag6);
                        fieldConstants.Add(PjField.pjTaskFlag7);
                        fieldConstants.Add(PjField.pjTaskFlag8);
                        fieldConstants.Add(PjField.pjTaskFlag9);
                        // Index 9 holds task flag 10, so a caller looking up flag n reads index n
                        // - 1.
                        fieldConstants.Add(PjField.pjTaskFlag10);
                        fieldConstants.Add(PjField.pjTaskFlag11);
                        fieldConstants.Add(PjField.pjTaskFlag12);
                        fieldConstants.Add(PjField.pjTaskFlag13);
                        fieldConstants.Add(PjField.pjTaskFlag14);
                        fieldConstants.Add(PjField.pjTaskFlag15);
                        fieldConstants.Add(PjField.pjTaskFlag16);
                        fieldConstants.Add(PjField.pjTaskFlag17);
                        fieldConstants.Add(PjField.pjTaskFlag18);
                        fieldConstants.Add(PjField.pjTaskFlag19);
                        // Twenty task flags are now in the list, and the resource check below adds
                        // nothing for pjTask.
                        fieldConstants.Add(PjField.pjTaskFlag20);
                    }
                    // The body runs only when the task check above was false for the same value,
                    // so the two flag lists are never joined into a forty-entry result.
                    if (entityType == PjFieldType.pjResource)
                    {
                        // Resource flag slots 1 to 20, in ascending order.
                        fieldConstants.Add(PjField.pjResourceFlag1);
                        fieldConstants.Add(PjField.pjResourceFlag2);
                        fieldConstants.Add(PjField.pjResourceFlag3);
                        fieldConstants.Add(PjField.pjResourceFlag4);
                        fieldConstants.Add(PjField.pjResourceFlag5);
                        fieldConstants.Add(PjField.pjResourceFlag6);
                        fieldConstants.Add(PjField.pjResourceFlag7);
                        fieldConstants.Add(PjField.pjResourceFlag8);
                        fieldConstants.Add(PjField.pjResourceFlag9);
                        fieldConstants.Add(PjField.pjResourceFlag10);
                        fieldConstants.Add(PjField.pjResourceFlag11);
                        fieldConstants.Add(PjField.pjResourceFlag12);
                        fieldConstants.Add(PjField.pjResourceFlag13);
                        fieldConstants.Add(PjField.pjResourceFlag14);
                        fieldConstants.Add(PjField.pjResourceFlag15);
                        fieldConstants.Add(PjField.pjResourceFlag16);
                        fieldConstants.Add(PjField.pjResourceFlag17);
                        fieldConstants.Add(PjField.pjResourceFlag18);
                        fieldConstants.Add(PjField.pjResourceFlag19);
                        // Closes the resource flag list at twenty entries, ending at index 19.
                        fieldConstants.Add(PjField.pjResourceFlag20);
                    }
                    // Ends the Flag case. The switch jumps from here to the return statement.
                    break;
                // From Date onward, every kind offers ten slots per entity, so the returned array
                // has length 10 when the entity is supported.
                case MSPFieldDataType.Date:
                    // Result lengths now differ from the earlier cases: thirty for Text, twenty
                    // for Number and Flag, and ten here. Code that walks the result should use its
                    // Length rather than one fixed count shared across kinds.
                    if (entityType == PjFieldType.pjTask)
                    {
                        // Task date slots 1 to 10, in ascending order.
                        fieldConstants.Add(PjField.pjTaskDate1);
                        fieldConstants.Add(PjField.pjTaskDate2);
                        fieldConstants.Add(PjField.pjTaskDate3);
                        fieldConstants.Add(PjField.pjTaskDate4);
                        fieldConstants.Add(PjField.pjTaskDate5);
                        fieldConstants.Add(PjField.pjTaskDate6);
                        fieldConstants.Add(PjField.pjTaskDate7);
                        fieldConstants.Add(PjField.pjTaskDate8);
                        fieldConstants.Add(PjField.pjTaskDate9);
                        // Tenth and last task date. A Date call for pjTask returns exactly ten
                        // items, with Date10 at index 9.
                        fieldConstants.Add(PjField.pjTaskDate10);
                    }
                    // For pjResource this is the only Date block that adds entries, giving a
                    // ten-item result.
                    if (entityType == PjFieldType.pjResource)
                    {
                        // Resource date slots 1 to 10, in ascending order.
                        fieldConstants.Add(PjField.pjResourceDate1);
                        fieldConstants.Add(PjField.pjResourceDate2);
                        fieldConstants.Add(PjField.pjResourceDate3);
                        fieldConstants.Add(PjField.pjResourceDate4);
                        fieldConstants.Add(PjField.pjResourceDate5);
                        fieldConstants.Add(PjField.pjResourceDate6);
                        fieldConstants.Add(PjField.pjResourceDate7);
                        fieldConstants.Add(PjField.pjResourceDate8);
                        fieldConstants.Add(PjField.pjResourceDate9);
                        // Index 9 of the resource date result.
                        fieldConstants.Add(PjField.pjResourceDate10);
                    }
                    // Ends the Date case.
                    break;
                // Duration has ten slots per entity.
                case MSPFieldDataType.Duration:
                    // Duration follows the same ten-slot shape as Date. An entity kind other than
                    // the two checked yields an empty array.
                    if (entityType == PjFieldType.pjTask)
                    {
                        // Task duration slots 1 to 10, in ascending order.
                        fieldConstants.Add(PjField.pjTaskDuration1);
                        fieldConstants.Add(PjField.pjTaskDuration2);
                        fieldConstants.Add(PjField.pjTaskDuration3);
                        fieldConstants.Add(PjField.pjTaskDuration4);
                        fieldConstants.Add(PjField.pjTaskDuration5);
                        fieldConstants.Add(PjField.pjTaskDuration6);
                        fieldConstants.Add(PjField.pjTaskDuration7);
                        fieldConstants.Add(PjField.pjTaskDuration8);
                        fieldConstants.Add(PjField.pjTaskDuration9);
                        // Ten task duration entries are now in the list. For example, index 3
                        // holds pjTaskDuration4.
                        fieldConstants.Add(PjField.pjTaskDuration10);
                    }
                    // False for pjTask, so the ten task durations stand as the result.
                    if (entityType == PjFieldType.pjResource)
                    {
                        // Resource duration slots 1 to 10, in ascending order.
                        fieldConstants.Add(PjField.pjResourceDuration1);
                        fieldConstants.Add(PjField.pjResourceDuration2);
                        fieldConstants.Add(PjField.pjResourceDuration3);
                        fieldConstants.Add(PjField.pjResourceDuration4);
                        fieldConstants.Add(PjField.pjResourceDuration5);
                        fieldConstants.Add(PjField.pjResourceDuration6);
                        fieldConstants.Add(PjField.pjResourceDuration7);
                        fieldConstants.Add(PjField.pjResourceDuration8);
                        fieldConstants.Add(PjField.pjResourceDuration9);
                        // The resource duration list ends at index 9 with slot 10.
                        fieldConstants.Add(PjField.pjResourceDuration10);
                    }
                    // Ends the Duration case.
                    break;
                // Cost has ten slots per entity.
                case MSPFieldDataType.Cost:
                    // Cost uses the same ten-slot layout, so index i maps to cost slot i + 1 for
                    // either entity kind.
                    if (entityType == PjFieldType.pjTask)
                    {
                        // Task cost slots 1 to 10, in ascending order.
                        fieldConstants.Add(PjField.pjTaskCost1);
                        fieldConstants.Add(PjField.pjTaskCost2);
                        fieldConstants.Add(PjField.pjTaskCost3);
                        fieldConstants.Add(PjField.pjTaskCost4);
                        fieldConstants.Add(PjField.pjTaskCost5);
                        fieldConstants.Add(PjField.pjTaskCost6);
                        fieldConstants.Add(PjField.pjTaskCost7);
                        fieldConstants.Add(PjField.pjTaskCost8);
                        fieldConstants.Add(PjField.pjTaskCost9);
                        // Final task cost entry, at index 9.
                        fieldConstants.Add(PjField.pjTaskCost10);
                    }
                    // Adds the resource cost slots only when the entity kind is pjResource. The
                    // task block added nothing in that case, so index 0 is pjResourceCost1.
                    if (entityType == PjFieldType.pjResource)
                    {
                        // Resource cost slots 1 to 10, in ascending order.
                        fieldConstants.Add(PjField.pjResourceCost1);
                        fieldConstants.Add(PjField.pjResourceCost2);
                        fieldConstants.Add(PjField.pjResourceCost3);
                        fieldConstants.Add(PjField.pjResourceCost4);
                        fieldConstants.Add(PjField.pjResourceCost5);
                        fieldConstants.Add(PjField.pjResourceCost6);
                        fieldConstants.Add(PjField.pjResourceCost7);
                        fieldConstants.Add(PjField.pjResourceCost8);
                        fieldConstants.Add(PjField.pjResourceCost9);
                        // Resource cost slot 10, the last of ten.
                        fieldConstants.Add(PjField.pjResourceCost10);
                    }
                    // Ends the Cost case.
                    break;
                // Outline code has ten slots per entity.
                case MSPFieldDataType.OutlineCode:
                    // Outline code slots also follow the ten-slot layout, one block per entity
                    // kind.
                    if (entityType == PjFieldType.pjTask)
                    {
                        // Task outline code slots 1 to 10, in ascending order.
                        fieldConstants.Add(PjField.pjTaskOutlineCode1);
                        fieldConstants.Add(PjField.pjTaskOutlineCode2);
                        fieldConstants.Add(PjField.pjTaskOutlineCode3);
                        fieldConstants.Add(PjField.pjTaskOutlineCode4);
                        fieldConstants.Add(PjField.pjTaskOutlineCode5);
                        fieldConstants.Add(PjField.pjTaskOutlineCode6);
                        fieldConstants.Add(PjField.pjTaskOutlineCode7);
                        fieldConstants.Add(PjField.pjTaskOutlineCode8);
                        fieldConstants.Add(PjField.pjTaskOutlineCode9);
                        // Index 9 of the task outline code result.
                        fieldConstants.Add(PjField.pjTaskOutlineCode10);
                    }
                    // For pjResource this block alone fills the list, giving ten resource outline
                    // code constants.
                    if (entityType == PjFieldType.pjResource)
                    {
                        // Resource outline code slots 1 to 10, in ascending order.
                        fieldConstants.Add(PjField.pjResourceOutlineCode1);
                        fieldConstants.Add(PjField.pjResourceOutlineCode2);
                        fieldConstants.Add(PjField.pjResourceOutlineCode3);
                        fieldConstants.Add(PjField.pjResourceOutlineCode4);
                        fieldConstants.Add(PjField.pjResourceOutlineCode5);
                        fieldConstants.Add(PjField.pjResourceOutlineCode6);
                        fieldConstants.Add(PjField.pjResourceOutlineCode7);
                        fieldConstants.Add(PjField.pjResourceOutlineCode8);
                        fieldConstants.Add(PjField.pjResourceOutlineCode9);
                        // Closes the resource outline code list at ten entries.
                        fieldConstants.Add(PjField.pjResourceOutlineCode10);
                    }
                    // Ends the OutlineCode case.
                    break;
                // Start has ten custom slots per entity. These are separate from the baseline
                // start values further down.
                case MSPFieldDataType.Start:
                    // Start is a custom slot kind, so index i here is start slot i + 1, not
                    // baseline i + 1 as in the baseline region.
                    if (entityType == PjFieldType.pjTask)
                    {
                        // Task start slots 1 to 10, in ascending order.
                        fieldConstants.Add(PjField.pjTaskStart1);
                        fieldConstants.Add(PjField.pjTaskStart2);
                        fieldConstants.Add(PjField.pjTaskStart3);
                        fieldConstants.Add(PjField.pjTaskStart4);
                        fieldConstants.Add(PjField.pjTaskStart5);
                        fieldConstants.Add(PjField.pjTaskStart6);
                        fieldConstants.Add(PjField.pjTaskStart7);
                        fieldConstants.Add(PjField.pjTaskStart8);
                        fieldConstants.Add(PjField.pjTaskStart9);
                        // Ten task start entries are now in the list. Index 4, for instance, holds
                        // pjTaskStart5.
                        fieldConstants.Add(PjField.pjTaskStart10);
                    }
                    // Adds the resource start slots only for pjResource.
                    if (entityType == PjFieldType.pjResource)
                    {
                        // Resource start slots 1 to 10, in ascending order.
                        fieldConstants.Add(PjField.pjResourceStart1);
                        fieldConstants.Add(PjField.pjResourceStart2);
                        fieldConstants.Add(PjField.pjResourceStart3);
                        fieldConstants.Add(PjField.pjResourceStart4);
                        fieldConstants.Add(PjField.pjResourceStart5);
                        fieldConstants.Add(PjField.pjResourceStart6);
                        fieldConstants.Add(PjField.pjResourceStart7);
                        fieldConstants.Add(PjField.pjResourceStart8);
                        fieldConstants.Add(PjField.pjResourceStart9);
                        // Index 9 of the resource start result.
                        fieldConstants.Add(PjField.pjResourceStart10);
                    }
                    // Ends the Start case.
                    break;
                // Finish has ten custom slots per entity. These are separate from the baseline
                // finish values further down.
                case MSPFieldDataType.Finish:
                    // Finish mirrors Start with ten slots per entity. A caller can therefore pair
                    // the Start and Finish results by index: index 2 of each refers to slot 3.
                    if (entityType == PjFieldType.pjTask)
                    {
                        // Task finish slots 1 to 10, in ascending order.
                        fieldConstants.Add(PjField.pjTaskFinish1);
                        fieldConstants.Add(PjField.pjTaskFinish2);
                        fieldConstants.Add(PjField.pjTaskFinish3);
                        fieldConstants.Add(PjField.pjTaskFinish4);
                        fieldConstants.Add(PjField.pjTaskFinish5);
                        fieldConstants.Add(PjField.pjTaskFinish6);
                        fieldConstants.Add(PjField.pjTaskFinish7);
                        fieldConstants.Add(PjField.pjTaskFinish8);
                        fieldConstants.Add(PjField.pjTaskFinish9);
                        // Task finish slot 10, the last entry for pjTask.
                        fieldConstants.Add(PjField.pjTaskFinish10);
                    }
                    // Runs the resource finish block only for pjResource.
                    if (entityType == PjFieldType.pjResource)
                    {
                        // Resource finish slots 1 to 10, in ascending order.
                        fieldConstants.Add(PjField.pjResourceFinish1);
                        fieldConstants.Add(PjField.pjResourceFinish2);
                        fieldConstants.Add(PjField.pjResourceFinish3);
                        fieldConstants.Add(PjField.pjResourceFinish4);
                        fieldConstants.Add(PjField.pjResourceFinish5);
                        fieldConstants.Add(PjField.pjResourceFinish6);
                        fieldConstants.Add(PjField.pjResourceFinish7);
                        fieldConstants.Add(PjField.pjResourceFinish8);
                        fieldConstants.Add(PjField.pjResourceFinish9);
                        // Closes the resource finish list at ten entries.
                        fieldConstants.Add(PjField.pjResourceFinish10);
                    }
                    // Ends the Finish case, the last of the custom slot kinds.
                    break;
                #region "Baselines"
                // In the baseline cases, the number inside each constant name is the baseline
                // index. Index i of the result therefore refers to baseline i + 1, not to a custom
                // field slot.
                case MSPFieldDataType.BaselineStart:
                    // No unnumbered baseline constant is added, so index 0 is
                    // pjTaskBaseline1Start. A caller wanting baseline 4 reads index 3.
                    if (entityType == PjFieldType.pjTask)
                    {
                        // Task baselines 1 to 10, in ascending order.
                        fieldConstants.Add(PjField.pjTaskBaseline1Start);
                        fieldConstants.Add(PjField.pjTaskBaseline2Start);
                        fieldConstants.Add(PjField.pjTaskBaseline3Start);
                        fieldConstants.Add(PjField.pjTaskBaseline4Start);
                        fieldConstants.Add(PjField.pjTaskBaseline5Start);
                        fieldConstants.Add(PjField.pjTaskBaseline6Start);
                        fieldConstants.Add(PjField.pjTaskBaseline7Start);
                        fieldConstants.Add(PjField.pjTaskBaseline8Start);
                        fieldConstants.Add(PjField.pjTaskBaseline9Start);
                        // Baseline 10 closes the task list at index 9.
                        fieldConstants.Add(PjField.pjTaskBaseline10Start);
                    }
                    // For pjResource this fills the list with ten resource baseline start
                    // constants. For pjTask it adds nothing.
                    if (entityType == PjFieldType.pjResource)
                    {
                        // Resource baselines 1 to 10, in the same order as the task list.
                        fieldConstants.Add(PjField.pjResourceBaseline1Start);
                        fieldConstants.Add(PjField.pjResourceBaseline2Start);
                        fieldConstants.Add(PjField.pjResourceBaseline3Start);
                        fieldConstants.Add(PjField.pjResourceBaseline4Start);
                        fieldConstants.Add(PjField.pjResourceBaseline5Start);
                        fieldConstants.Add(PjField.pjResourceBaseline6Start);
                        fieldConstants.Add(PjField.pjResourceBaseline7Start);
                        fieldConstants.Add(PjField.pjResourceBaseline8Start);
                        fieldConstants.Add(PjField.pjResourceBaseline9Start);
                        // Resource baseline 10, at index 9.
                        fieldConstants.Add(PjField.pjResourceBaseline10Start);
                    }
                    // Ends the BaselineStart case.
                    break;
                // Baseline finish is offered for both tasks and resources.
                case MSPFieldDataType.BaselineFinish:
                    // Same layout as BaselineStart, so index 0 of each refers to baseline 1 and
                    // the start and finish results line up position by position.
                    if (entityType == PjFieldType.pjTask)
                    {
                        // Task baseline finish values 1 to 10, in ascending order.
                        fieldConstants.Add(PjField.pjTaskBaseline1Finish);
                        fieldConstants.Add(PjField.pjTaskBaseline2Finish);
                        fieldConstants.Add(PjField.pjTaskBaseline3Finish);
                        fieldConstants.Add(PjField.pjTaskBaseline4Finish);
                        fieldConstants.Add(PjField.pjTaskBaseline5Finish);
                        fieldConstants.Add(PjField.pjTaskBaseline6Finish);
                        fieldConstants.Add(PjField.pjTaskBaseline7Finish);
                        fieldConstants.Add(PjField.pjTaskBaseline8Finish);
                        fieldConstants.Add(PjField.pjTaskBaseline9Finish);
                        // Task baseline 10 finish, at index 9.
                        fieldConstants.Add(PjField.pjTaskBaseline10Finish);
                    }
                    // Only pjResource reaches the body of this block.
                    if (entityType == PjFieldType.pjResource)
                    {
                        // Resource baseline finish values 1 to 10, in ascending order.
                        fieldConstants.Add(PjField.pjResourceBaseline1Finish);
                        fieldConstants.Add(PjField.pjResourceBaseline2Finish);
                        fieldConstants.Add(PjField.pjResourceBaseline3Finish);
                        fieldConstants.Add(PjField.pjResourceBaseline4Finish);
                        fieldConstants.Add(PjField.pjResourceBaseline5Finish);
                        fieldConstants.Add(PjField.pjResourceBaseline6Finish);
                        fieldConstants.Add(PjField.pjResourceBaseline7Finish);
                        fieldConstants.Add(PjField.pjResourceBaseline8Finish);
                        fieldConstants.Add(PjField.pjResourceBaseline9Finish);
                        // Resource baseline 10 finish, the last of ten.
                        fieldConstants.Add(PjField.pjResourceBaseline10Finish);
                    }
                    // Ends the BaselineFinish case.
                    break;
                // Baseline work is offered for both tasks and resources.
                case MSPFieldDataType.BaselineWork:
                    // Baseline work follows the same ten-entry baseline layout for both entity
                    // kinds.
                    if (entityType == PjFieldType.pjTask)
                    {
                        // Task baseline work values 1 to 10, in ascending order.
                        fieldConstants.Add(PjField.pjTaskBaseline1Work);
                        fieldConstants.Add(PjField.pjTaskBaseline2Work);
                        fieldConstants.Add(PjField.pjTaskBaseline3Work);
                        fieldConstants.Add(PjField.pjTaskBaseline4Work);
                        fieldConstants.Add(PjField.pjTaskBaseline5Work);
                        fieldConstants.Add(PjField.pjTaskBaseline6Work);
                        fieldConstants.Add(PjField.pjTaskBaseline7Work);
                        fieldConstants.Add(PjField.pjTaskBaseline8Work);
                        fieldConstants.Add(PjField.pjTaskBaseline9Work);
                        // Task baseline 10 work, at index 9.
                        fieldConstants.Add(PjField.pjTaskBaseline10Work);
                    }
                    // Fills ten resource entries only for pjResource.
                    if (entityType == PjFieldType.pjResource)
                    {
                        // Resource baseline work values 1 to 10, in ascending order.
                        fieldConstants.Add(PjField.pjResourceBaseline1Work);
                        fieldConstants.Add(PjField.pjResourceBaseline2Work);
                        fieldConstants.Add(PjField.pjResourceBaseline3Work);
                        fieldConstants.Add(PjField.pjResourceBaseline4Work);
                        fieldConstants.Add(PjField.pjResourceBaseline5Work);
                        fieldConstants.Add(PjField.pjResourceBaseline6Work);
                        fieldConstants.Add(PjField.pjResourceBaseline7Work);
                        fieldConstants.Add(PjField.pjResourceBaseline8Work);
                        fieldConstants.Add(PjField.pjResourceBaseline9Work);
                        // Last resource baseline work entry.
                        fieldConstants.Add(PjField.pjResourceBaseline10Work);
                    }
                    // Ends the BaselineWork case.
                    break;
                // Baseline cost is offered for both tasks and resources.
                case MSPFieldDataType.BaselineCost:
                    // Baseline cost keeps baseline order, so index 2 holds the baseline 3 cost for
                    // either entity kind.
                    if (entityType == PjFieldType.pjTask)
                    {
                        // Task baseline cost values 1 to 10, in ascending order.
                        fieldConstants.Add(PjField.pjTaskBaseline1Cost);
                        fieldConstants.Add(PjField.pjTaskBaseline2Cost);
                        fieldConstants.Add(PjField.pjTaskBaseline3Cost);
                        fieldConstants.Add(PjField.pjTaskBaseline4Cost);
                        fieldConstants.Add(PjField.pjTaskBaseline5Cost);
                        fieldConstants.Add(PjField.pjTaskBaseline6Cost);
                        fieldConstants.Add(PjField.pjTaskBaseline7Cost);
                        fieldConstants.Add(PjField.pjTaskBaseline8Cost);
                        fieldConstants.Add(PjField.pjTaskBaseline9Cost);
                        // Task baseline 10 cost, at index 9.
                        fieldConstants.Add(PjField.pjTaskBaseline10Cost);
                    }
                    // Fills ten resource entries only for pjResource.
                    if (entityType == PjFieldType.pjResource)
                    {
                        // Resource baseline cost values 1 to 10, in ascending order.
                        fieldConstants.Add(PjField.pjResourceBaseline1Cost);
                        fieldConstants.Add(PjField.pjResourceBaseline2Cost);
                        fieldConstants.Add(PjField.pjResourceBaseline3Cost);
                        fieldConstants.Add(PjField.pjResourceBaseline4Cost);
                        fieldConstants.Add(PjField.pjResourceBaseline5Cost);
                        fieldConstants.Add(PjField.pjResourceBaseline6Cost);
                        fieldConstants.Add(PjField.pjResourceBaseline7Cost);
                        fieldConstants.Add(PjField.pjResourceBaseline8Cost);
                        fieldConstants.Add(PjField.pjResourceBaseline9Cost);
                        // Last resource baseline cost entry.
                        fieldConstants.Add(PjField.pjResourceBaseline10Cost);
                    }
                    // Ends the BaselineCost case.
                    break;
                // Baseline budget work is offered for both tasks and resources.
                case MSPFieldDataType.BaselineBudgetWork:
                    // There are ten baseline budget work constants per entity, in baseline order.
                    if (entityType == PjFieldType.pjTask)
                    {
                        // Task baseline budget work values 1 to 10, in ascending order.
                        fieldConstants.Add(PjField.pjTaskBaseline1BudgetWork);
                        fieldConstants.Add(PjField.pjTaskBaseline2BudgetWork);
                        fieldConstants.Add(PjField.pjTaskBaseline3BudgetWork);
                        fieldConstants.Add(PjField.pjTaskBaseline4BudgetWork);
                        fieldConstants.Add(PjField.pjTaskBaseline5BudgetWork);
                        fieldConstants.Add(PjField.pjTaskBaseline6BudgetWork);
                        fieldConstants.Add(PjField.pjTaskBaseline7BudgetWork);
                        fieldConstants.Add(PjField.pjTaskBaseline8BudgetWork);
                        fieldConstants.Add(PjField.pjTaskBaseline9BudgetWork);
                        // Task baseline 10 budget work, at index 9.
                        fieldConstants.Add(PjField.pjTaskBaseline10BudgetWork);
                    }
                    // Fills ten resource entries only for pjResource.
                    if (entityType == PjFieldType.pjResource)
                    {
                        // Resource baseline budget work values 1 to 10, in ascending order.
                        fieldConstants.Add(PjField.pjResourceBaseline1BudgetWork);
                        fieldConstants.Add(PjField.pjResourceBaseline2BudgetWork);
                        fieldConstants.Add(PjField.pjResourceBaseline3BudgetWork);
                        fieldConstants.Add(PjField.pjResourceBaseline4BudgetWork);
                        fieldConstants.Add(PjField.pjResourceBaseline5BudgetWork);
                        fieldConstants.Add(PjField.pjResourceBaseline6BudgetWork);
                        fieldConstants.Add(PjField.pjResourceBaseline7BudgetWork);
                        fieldConstants.Add(PjField.pjResourceBaseline8BudgetWork);
                        fieldConstants.Add(PjField.pjResourceBaseline9BudgetWork);
                        // Last resource baseline budget work entry.
                        fieldConstants.Add(PjField.pjResourceBaseline10BudgetWork);
                    }
                    // Ends the BaselineBudgetWork case.
                    break;
                // Baseline budget cost is the last kind offered for both entities. Every case
                // after it fills the list only for pjTask.
                case MSPFieldDataType.BaselineBudgetCost:
                    // A pjTask call yields ten entries, starting with baseline 1. A pjResource
                    // call skips this block and is filled by the one below.
                    if (entityType == PjFieldType.pjTask)
                    {
                        // Task baseline budget cost values 1 to 10, in ascending order.
                        fieldConstants.Add(PjField.pjTaskBaseline1BudgetCost);
                        fieldConstants.Add(PjField.pjTaskBaseline2BudgetCost);
                        fieldConstants.Add(PjField.pjTaskBaseline3BudgetCost);
                        fieldConstants.Add(PjField.pjTaskBaseline4BudgetCost);
                        fieldConstants.Add(PjField.pjTaskBaseline5BudgetCost);
                        fieldConstants.Add(PjField.pjTaskBaseline6BudgetCost);
                        fieldConstants.Add(PjField.pjTaskBaseline7BudgetCost);
                        fieldConstants.Add(PjField.pjTaskBaseline8BudgetCost);
                        fieldConstants.Add(PjField.pjTaskBaseline9BudgetCost);
                        // Task baseline 10 budget cost, at index 9.
                        fieldConstants.Add(PjField.pjTaskBaseline10BudgetCost);
                    }
                    // This is the last resource block in the method. No case after it adds
                    // resource constants.
                    if (entityType == PjFieldType.pjResource)
                    {
                        // Resource baseline budget cost values 1 to 10, in ascending order.
                        fieldConstants.Add(PjField.pjResourceBaseline1BudgetCost);
                        fieldConstants.Add(PjField.pjResourceBaseline2BudgetCost);
                        fieldConstants.Add(PjField.pjResourceBaseline3BudgetCost);
                        fieldConstants.Add(PjField.pjResourceBaseline4BudgetCost);
                        fieldConstants.Add(PjField.pjResourceBaseline5BudgetCost);
                        fieldConstants.Add(PjField.pjResourceBaseline6BudgetCost);
                        fieldConstants.Add(PjField.pjResourceBaseline7BudgetCost);
                        fieldConstants.Add(PjField.pjResourceBaseline8BudgetCost);
                        fieldConstants.Add(PjField.pjResourceBaseline9BudgetCost);
                        // Last resource baseline budget cost entry.
                        fieldConstants.Add(PjField.pjResourceBaseline10BudgetCost);
                    }
                    // Ends the BaselineBudgetCost case.
                    break;
                // This case has only a task block. A pjResource request therefore returns an empty
                // array instead of failing, and callers must treat length 0 as "not available for
                // this entity".
                case MSPFieldDataType.BaselineDeliverableStart:
                    // With pjResource this check is false, and the case has no other block, so the
                    // list stays empty and the method returns a zero-length array.
                    if (entityType == PjFieldType.pjTask)
                    {
                        // Task baseline deliverable start values 1 to 10, in ascending order.
                        fieldConstants.Add(PjField.pjTaskBaseline1DeliverableStart);
                        fieldConstants.Add(PjField.pjTaskBaseline2DeliverableStart);
                        fieldConstants.Add(PjField.pjTaskBaseline3DeliverableStart);
                        fieldConstants.Add(PjField.pjTaskBaseline4DeliverableStart);
                        fieldConstants.Add(PjField.pjTaskBaseline5DeliverableStart);
                        fieldConstants.Add(PjField.pjTaskBaseline6DeliverableStart);
                        fieldConstants.Add(PjField.pjTaskBaseline7DeliverableStart);
                        fieldConstants.Add(PjField.pjTaskBaseline8DeliverableStart);
                        fieldConstants.Add(PjField.pjTaskBaseline9DeliverableStart);
                        // Task baseline 10 deliverable start, at index 9.
                        fieldConstants.Add(PjField.pjTaskBaseline10DeliverableStart);
                    }
                    // Ends the BaselineDeliverableStart case.
                    break;
                // Task only. A pjResource request returns an empty array.
                case MSPFieldDataType.BaselineDeliverableFinish:
                    // Same task-only shape as the deliverable start case, so the start and finish
                    // results line up by baseline index.
                    if (entityType == PjFieldType.pjTask)
                    {
                        // Task baseline deliverable finish values 1 to 10, in ascending order.
                        fieldConstants.Add(PjField.pjTaskBaseline1DeliverableFinish);
                        fieldConstants.Add(PjField.pjTaskBaseline2DeliverableFinish);
                        fieldConstants.Add(PjField.pjTaskBaseline3DeliverableFinish);
                        fieldConstants.Add(PjField.pjTaskBaseline4DeliverableFinish);
                        fieldConstants.Add(PjField.pjTaskBaseline5DeliverableFinish);
                        fieldConstants.Add(PjField.pjTaskBaseline6DeliverableFinish);
                        fieldConstants.Add(PjField.pjTaskBaseline7DeliverableFinish);
                        fieldConstants.Add(PjField.pjTaskBaseline8DeliverableFinish);
                        fieldConstants.Add(PjField.pjTaskBaseline9DeliverableFinish);
                        // Task baseline 10 deliverable finish, at index 9.
                        fieldConstants.Add(PjField.pjTaskBaseline10DeliverableFinish);
                    }
                    // Ends the BaselineDeliverableFinish case.
                    break;
                // Task only. A pjResource request returns an empty array.
                case MSPFieldDataType.BaselineDuration:
                    // Ten task baseline duration constants in baseline order, so index 0 is
                    // baseline 1.
                    if (entityType == PjFieldType.pjTask)
                    {
                        // Task baseline duration values 1 to 10, in ascending order.
                        fieldConstants.Add(PjField.pjTaskBaseline1Duration);
                        fieldConstants.Add(PjField.pjTaskBaseline2Duration);
                        fieldConstants.Add(PjField.pjTaskBaseline3Duration);
                        fieldConstants.Add(PjField.pjTaskBaseline4Duration);
                        fieldConstants.Add(PjField.pjTaskBaseline5Duration);
                        fieldConstants.Add(PjField.pjTaskBaseline6Duration);
                        fieldConstants.Add(PjField.pjTaskBaseline7Duration);
                        fieldConstants.Add(PjField.pjTaskBaseline8Duration);
                        fieldConstants.Add(PjField.pjTaskBaseline9Duration);
                        // Task baseline 10 duration, at index 9.
                        fieldConstants.Add(PjField.pjTaskBaseline10Duration);
                    }
                    // Ends the BaselineDuration case.
                    break;
                // Task only. A pjResource request returns an empty array.
                case MSPFieldDataType.BaselineEstimatedDuration:
                    // Task only, with ten entries in baseline order. A caller wanting baseline 6
                    // reads index 5.
                    if (entityType == PjFieldType.pjTask)
                    {
                        // Task baseline estimated duration values 1 to 10, in ascending order.
                        fieldConstants.Add(PjField.pjTaskBaseline1DurationEstimated);
                        fieldConstants.Add(PjField.pjTaskBaseline2DurationEstimated);
                        fieldConstants.Add(PjField.pjTaskBaseline3DurationEstimated);
                        fieldConstants.Add(PjField.pjTaskBaseline4DurationEstimated);
                        fieldConstants.Add(PjField.pjTaskBaseline5DurationEstimated);
                        fieldConstants.Add(PjField.pjTaskBaseline6DurationEstimated);
                        fieldConstants.Add(PjField.pjTaskBaseline7DurationEstimated);
                        fieldConstants.Add(PjField.pjTaskBaseline8DurationEstimated);
                        fieldConstants.Add(PjField.pjTaskBaseline9DurationEstimated);
                        // Task baseline 10 estimated duration, at index 9.
                        fieldConstants.Add(PjField.pjTaskBaseline10DurationEstimated);
                    }
                    // Ends the BaselineEstimatedDuration case.
                    break;
                // Task only. A pjResource request returns an empty array.
                case MSPFieldDataType.BaselineEstimatedStart:
                    // Ten task entries in baseline order. For pjResource the list stays empty.
                    if (entityType == PjFieldType.pjTask)
                    {
                        // Task baseline estimated start values 1 to 10, in ascending order, so
                        // index 0 is baseline 1.
                        fieldConstants.Add(PjField.pjTaskBaseline1EstimatedStart);
                        fieldConstants.Add(PjField.pjTaskBaseline2EstimatedStart);
                        fieldConstants.Add(PjField.pjTaskBaseline3EstimatedStart);
                        fieldConstants.Add(PjField.pjTaskBaseline4EstimatedStart);
                        fieldConstants.Add(PjField.pjTaskBaseline5EstimatedStart);
                        fieldConstants.Add(PjField.pjTaskBaseline6EstimatedStart);
                        fieldConstants.Add(PjField.pjTaskBaseline7EstimatedStart);
                        fieldConstants.Add(PjField.pjTaskBaseline8EstimatedStart);
                        fieldConstants.Add(PjField.pjTaskBaseline9EstimatedStart);
                        // Baseline 10 estimated start, at index 9.
                        fieldConstants.Add(PjField.pjTaskBaseline10EstimatedStart);
                    }
                    // Ends the BaselineEstimatedStart case.
                    break;
                // Task only. A pjResource request returns an empty array.
                case MSPFieldDataType.BaselineEstimatedFinish:
                    // Pairs with the estimated start case: both return ten task entries for the
                    // same baselines at the same positions.
                    if (entityType == PjFieldType.pjTask)
                    {
                        // Task baseline estimated finish values 1 to 10, in ascending order.
                        fieldConstants.Add(PjField.pjTaskBaseline1EstimatedFinish);
                        fieldConstants.Add(PjField.pjTaskBaseline2EstimatedFinish);
                        fieldConstants.Add(PjField.pjTaskBaseline3EstimatedFinish);
                        fieldConstants.Add(PjField.pjTaskBaseline4EstimatedFinish);
                        fieldConstants.Add(PjField.pjTaskBaseline5EstimatedFinish);
                        fieldConstants.Add(PjField.pjTaskBaseline6EstimatedFinish);
                        fieldConstants.Add(PjField.pjTaskBaseline7EstimatedFinish);
                        fieldConstants.Add(PjField.pjTaskBaseline8EstimatedFinish);
                        fieldConstants.Add(PjField.pjTaskBaseline9EstimatedFinish);
                        // Baseline 10 estimated finish, at index 9.
                        fieldConstants.Add(PjField.pjTaskBaseline10EstimatedFinish);
                    }
                    // Ends the BaselineEstimatedFinish case.
                    break;
                // Task only. A pjResource request returns an empty array.
                case MSPFieldDataType.BaselineFixedCost:
                    // Task only, like the other later baseline kinds. With pjResource the array is
                    // empty.
                    if (entityType == PjFieldType.pjTask)
                    {
                        // These entries are raw integers cast to PjField instead of named members.
                        // A cast to an enum accepts any integer, so the compiler cannot check
                        // these values. Keep exactly ten entries, in this order, so that positions
                        // line up with the other baseline cases.
                        fieldConstants.Add((PjField)188744169);
                        fieldConstants.Add((PjField)188744180);
                        fieldConstants.Add((PjField)188744191);
                        fieldConstants.Add((PjField)188744202);
                        fieldConstants.Add((PjField)188744213);
                        fieldConstants.Add((PjField)188744231);
                        fieldConstants.Add((PjField)188744242);
                        fieldConstants.Add((PjField)188744253);
                        fieldConstants.Add((PjField)188744264);
                        // Tenth and last entry of this case, so the result for pjTask has length
                        // 10.
                        fieldConstants.Add((PjField)188744275);
                    }
                    // Ends the BaselineFixedCost case.
                    break;
                // Task only. A pjResource request returns an empty array.
                case MSPFieldDataType.BaselineFixedCostAccrual:
                    // Ten task entries in baseline order. A pjResource request gets an empty
                    // array.
                    if (entityType == PjFieldType.pjTask)
                    {
                        // Task baseline fixed cost accrual values 1 to 10, in ascending order.
                        fieldConstants.Add(PjField.pjTaskBaseline1FixedCostAccrual);
                        fieldConstants.Add(PjField.pjTaskBaseline2FixedCostAccrual);
                        fieldConstants.Add(PjField.pjTaskBaseline3FixedCostAccrual);
                        fieldConstants.Add(PjField.pjTaskBaseline4FixedCostAccrual);
                        fieldConstants.Add(PjField.pjTaskBaseline5FixedCostAccrual);
                        fieldConstants.Add(PjField.pjTaskBaseline6FixedCostAccrual);
                        fieldConstants.Add(PjField.pjTaskBaseline7FixedCostAccrual);
                        fieldConstants.Add(PjField.pjTaskBaseline8FixedCostAccrual);
                        fieldConstants.Add(PjField.pjTaskBaseline9FixedCostAccrual);
                        // Task baseline 10 fixed cost accrual, at index 9.
                        fieldConstants.Add(PjField.pjTaskBaseline10FixedCostAccrual);
                    }
                    // Last break in the switch. Control goes straight to the return below with
                    // whatever this case added.
                    break;
                    #endregion
            }

            // Builds a new array on every call, so a caller may change the result without
            // affecting later calls.
            return fieldConstants.ToArray();
        }
    }
}
