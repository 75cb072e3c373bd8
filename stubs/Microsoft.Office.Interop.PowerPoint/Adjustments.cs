namespace Microsoft.Office.Interop.PowerPoint
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The Guid must match the PowerPoint type library so the embedded interface binds to the real
    /// object.
    /// </summary>
    [ComImport]
    [TypeIdentifier]
    [Guid("9149347C-5A91-11CF-8700-00AA0060263B")]
    public interface Adjustments
    {
        /// <summary>
        /// The adjustment index is used as given and passed straight to PowerPoint.
        /// </summary>
        [DispId(0)]
        float this[[In] int Index] { [DispId(0)] [MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0)] [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
    }
}
