/*
 * Lists three percent fields at values 0 to 2, then Number1 through Number20 at 3 to 22. Values
 * follow declaration order, so inserting a member shifts every later number.
 */
namespace FentaLin
{
    public enum PjPercentCompleteField
    {
        PctComplete,
        PhysicalPctComplete,
        PctWorkComplete,
        Number1,
        Number2,
        Number3,
        Number4,
        Number5,
        Number6,
        Number7,
        Number8,
        Number9,
        Number10,
        Number11,
        Number12,
        Number13,
        Number14,
        Number15,
        Number16,
        Number17,
        Number18,
        Number19,
        Number20,
    }
}
