// Stands in for the Office type library's MsoMergeCmd (Microsoft.Office.Core); TypeIdentifier kept as a comment: a referenced type carrying it is hidden from the compiler.
namespace Microsoft.Office.Core
{
    // [global::System.Runtime.InteropServices.TypeIdentifier("2df8d04c-5bfa-101b-bde5-00aa0044de52", "Microsoft.Office.Core.MsoMergeCmd")]
    public enum MsoMergeCmd
    {
        /// <summary>
        /// Values start at 1, so 0 is not a valid merge command.
        /// </summary>
        msoMergeUnion = 1,
        msoMergeCombine,
        msoMergeIntersect,
        msoMergeSubtract,
        msoMergeFragment,
    }
}
