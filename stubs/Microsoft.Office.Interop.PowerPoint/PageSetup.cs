using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.PowerPoint
{
    [ComImport]
    [TypeIdentifier]
    [Guid("91493466-5A91-11CF-8700-00AA0060263B")]
    public interface PageSetup
    {
        /// <summary>
        /// The width is in points; DispId 2005 must match PowerPoint's dispatch id.
        /// </summary>
        [DispId(2005)]
        float SlideWidth { [DispId(2005)] [MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(2005)] [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
    }
}
