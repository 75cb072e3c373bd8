// Stands in for the Office type library's MsoAlignCmd (Microsoft.Office.Core); TypeIdentifier kept as a comment: a referenced type carrying it is hidden from the compiler.
namespace Microsoft.Office.Core
{
    /// <summary>
    /// The TypeIdentifier attribute lets this local copy stand in for the Office type when embedded
    /// interop types are matched.
    /// </summary>
    // [global::System.Runtime.InteropServices.TypeIdentifier("2df8d04c-5bfa-101b-bde5-00aa0044de52", "Microsoft.Office.Core.MsoAlignCmd")]
    public enum MsoAlignCmd
    {
        msoAlignLefts,
        msoAlignCenters,
        msoAlignRights,
        msoAlignTops,
        msoAlignMiddles,
        msoAlignBottoms,
    }
}
