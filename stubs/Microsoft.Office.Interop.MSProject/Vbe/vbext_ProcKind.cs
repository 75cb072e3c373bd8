namespace Microsoft.Vbe.Interop
{
  using System.Diagnostics.CodeAnalysis;
  using System.Runtime.CompilerServices;
  using System.Runtime.InteropServices;

  /// <summary>
  /// Member order fixes the underlying values from 0 to 3, which must match the COM enum.
  /// </summary>
  [TypeIdentifier("0002e157-0000-0000-c000-000000000046", "Microsoft.Vbe.Interop.vbext_ProcKind")]
  public enum vbext_ProcKind
  {
    vbext_pk_Proc,
    vbext_pk_Let,
    vbext_pk_Set,
    vbext_pk_Get,
  }
}
