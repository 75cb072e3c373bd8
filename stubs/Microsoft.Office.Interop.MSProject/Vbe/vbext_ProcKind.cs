// Stands in for the MS Project interop assembly: the VBA procedure kind enum (Microsoft.Vbe.Interop, from 019).
namespace Microsoft.Vbe.Interop
{
  using System.Diagnostics.CodeAnalysis;
  using System.Runtime.CompilerServices;
  using System.Runtime.InteropServices;

  /// <summary>
  /// Member order fixes the underlying values from 0 to 3, which must match the COM enum.
  /// </summary>
  public enum vbext_ProcKind
  {
    vbext_pk_Proc,
    vbext_pk_Let,
    vbext_pk_Set,
    vbext_pk_Get,
  }
}
