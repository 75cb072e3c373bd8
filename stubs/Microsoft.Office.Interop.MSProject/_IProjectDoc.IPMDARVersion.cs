// Stands in for the MS Project interop assembly: the project document interface (from 010; a repeat of _IProjectDoc.cs, left out of the build).
using System;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using MSProjectUtilities;

namespace Microsoft.Office.Interop.MSProject
{
    /// <summary>
    /// This stub declares only a handful of the project document's members. The real interop
    /// interface also exposes Tasks, Calendar and many others, so code built against this stub can
    /// reach only the properties listed here.
    /// </summary>
    [ComImport]
    [Guid("00020B00-0000-0000-C000-000000000046")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [DefaultMember("Name")]
    public interface _IProjectDoc
    {
        [DispId(10)]
        Calendars BaseCalendars { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(10)][return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(9)]
        object CurrentDate { [MethodImpl(MethodImplOptions.InternalCall), DispId(9)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(9)] set; }
        [DispId(142)]
        object ActualFinish { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(142)][return: MarshalAs(UnmanagedType.Struct)] get; }
        [DispId(141)]
        object ActualStart { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(141)][return: MarshalAs(UnmanagedType.Struct)] get; }
        [DispId(143)]
        object BaselineStart { [MethodImpl(MethodImplOptions.InternalCall), DispId(143)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(143)] set; }
        [DispId(144)]
        object BaselineFinish { [MethodImpl(MethodImplOptions.InternalCall), DispId(144)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(144)] set; }
        [DispId(0)]
        string Name { [MethodImpl(MethodImplOptions.InternalCall), DispId(0)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0)] set; }
        [DispId(80)]
        Task ProjectSummaryTask { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(80)][return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(2)]
        Resources Resources { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(2)][return: MarshalAs(UnmanagedType.Interface)] get; }
        [DispId(75)]
        object StatusDate { [MethodImpl(MethodImplOptions.InternalCall), DispId(75)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(75)] set; }
        [DispId(6007)]
        Subprojects Subprojects { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(6007)][return: MarshalAs(UnmanagedType.Interface)] get; }
    }
}
