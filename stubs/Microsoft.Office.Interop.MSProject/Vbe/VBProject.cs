// Stands in for the VBA extensibility interop (Microsoft.Vbe.Interop) types the add-ins reach.
using System.Collections;

namespace Microsoft.Vbe.Interop
{
    public interface VBProject { VBComponents VBComponents { get; } }
    public interface VBComponents : IEnumerable { int Count { get; } VBComponent this[object Index] { get; } }
    public interface VBComponent { string Name { get; set; } CodeModule CodeModule { get; } }
    public interface CodeModule : _CodeModule { }
}
