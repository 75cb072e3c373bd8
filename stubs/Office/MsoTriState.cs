// Stands in for the Office type library's MsoTriState (Microsoft.Office.Core); TypeIdentifier kept as a comment: a referenced type carrying it is hidden from the compiler.
namespace Microsoft.Office.Core
{
    // [global::System.Runtime.InteropServices.TypeIdentifier("2df8d04c-5bfa-101b-bde5-00aa0044de52", "Microsoft.Office.Core.MsoTriState")]
    public enum MsoTriState
    {
        /// <summary>
        /// For COM, true is -1 while false is 0; msoCTrue is 1, and Toggle and Mixed are -3 and -2.
        /// </summary>
        msoTrue = -1,
        msoFalse,
        msoCTrue,
        msoTriStateToggle = -3,
        msoTriStateMixed,

    }
}
