// Stands in for the Office type library's MsoLineStyle (Microsoft.Office.Core); TypeIdentifier kept as a comment: a referenced type carrying it is hidden from the compiler.
namespace Microsoft.Office.Core
{
    // [global::System.Runtime.InteropServices.TypeIdentifier("2df8d04c-5bfa-101b-bde5-00aa0044de52", "Microsoft.Office.Core.MsoLineStyle")]
    public enum MsoLineStyle
    {
        /// <summary>
        /// Mixed is -2 and is returned when a selection has differing styles; the other values
        /// start at 1.
        /// </summary>
        msoLineStyleMixed = -2,
        msoLineSingle = 1,
        msoLineThinThin,
        msoLineThinThick,
        msoLineThickThin,
        msoLineThickBetweenThin,
    }
}
