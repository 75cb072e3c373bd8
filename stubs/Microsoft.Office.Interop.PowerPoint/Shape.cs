using Microsoft.Office.Core;
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.PowerPoint
{
    /// <summary>
    /// Only the members listed here can be called; each DispId must equal PowerPoint's own id, or
    /// the call reaches the wrong member.
    /// </summary>
    [ComImport]
    [TypeIdentifier]
    [Guid("91493479-5A91-11CF-8700-00AA0060263B")]
    public interface Shape
    {
        [DispId(100)]
        Microsoft.Office.Interop.PowerPoint.Adjustments Adjustments { [DispId(100)] [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)] get; }

        [DispId(109)]
        float Height { [DispId(109)] [MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(109)] [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }

        [DispId(111)]
        float Left { [DispId(111)] [MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(111)] [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }

        /// <summary>
        /// This takes the tri-state rather than bool, so pass msoTrue (-1) or msoFalse (0).
        /// </summary>
        [DispId(113)]
        MsoTriState LockAspectRatio { [DispId(113)] [MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(113)] [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }

        /// <summary>
        /// The name is marshalled as a COM BSTR in both directions.
        /// </summary>
        [DispId(115)]
        string Name { [DispId(115)] [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(115)] [MethodImpl(MethodImplOptions.InternalCall)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(123)]
        float Top { [DispId(123)] [MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(123)] [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }

        [DispId(128)]
        float Width { [DispId(128)] [MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(128)] [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }

        /// <summary>
        /// The Id is read-only and is assigned by PowerPoint.
        /// </summary>
        [DispId(139)]
        int Id { [DispId(139)] [MethodImpl(MethodImplOptions.InternalCall)] get; }
    }
}
