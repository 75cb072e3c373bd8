// Stands in for the MS Project interop assembly: the VBA code module interface (Microsoft.Vbe.Interop, from 019).
namespace Microsoft.Vbe.Interop
{
  using System;
  using System.Diagnostics.CodeAnalysis;
  using System.Runtime.CompilerServices;
  using System.Runtime.InteropServices;

  /// <summary>
  /// Counts, deletes and maps lines of a VBA code module; unlike the library interface, this stub
  /// omits members such as InsertLines.
  /// </summary>
  [Guid("0002E16E-0000-0000-C000-000000000046")]
  [ComImport]
  public interface _CodeModule
  {
    [DispId(0)]
    string Name {[DispId(0), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(0), MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr), In] set; }

    [DispId(1610743815)]
    int CountOfLines { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743815)] get; }

    [DispId(1610743817)]
    [MethodImpl(MethodImplOptions.InternalCall)]
    void DeleteLines([In] int StartLine, [In] int Count = 1);

    [DispId(1610743820)]
    [MethodImpl(MethodImplOptions.InternalCall)]
    [SpecialName]
    int get_ProcCountLines([In][MarshalAs(UnmanagedType.BStr)] string ProcName, [In] vbext_ProcKind ProcKind);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610743822)]
    [SpecialName]
    [return: MarshalAs(UnmanagedType.BStr)]
    string get_ProcOfLine([In] int Line, out vbext_ProcKind ProcKind);

    [DispId(1610743823)]
    int CountOfDeclarationLines { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743823)] get; }
  }
}
