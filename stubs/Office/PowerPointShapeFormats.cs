// Stands in for the Office type library's shape-format types (Microsoft.Office.Core) that PowerPoint returns;
// stubs/Microsoft.Office.Interop.PowerPoint implements them (written by h8 for 011).
namespace Microsoft.Office.Core
{
    /// <summary>
    /// Unlike Office's, these interfaces carry only some of Office's members and no COM import
    /// attributes.
    /// </summary>
    public interface ColorFormat { int RGB { get; set; } float Brightness { get; set; } }
    public interface FillFormat { MsoTriState Visible { get; set; } ColorFormat ForeColor { get; } }
    public interface Font2 { FillFormat Fill { get; } float Size { get; set; } MsoTriState Bold { get; set; } MsoTriState Italic { get; set; } }
    public interface TextRange2 { string Text { get; set; } Font2 Font { get; } }
    public interface TextFrame2 { TextRange2 TextRange { get; } MsoTriState HasText { get; } }
    public interface GradientStop { ColorFormat Color { get; } float Position { get; set; } }
    public interface GradientStops : System.Collections.IEnumerable { int Count { get; } GradientStop this[int Index] { get; } void Insert(int RGB, float Position, float Transparency = 0, int Index = -1); void Delete(int Index = -1); }
    public interface GlowFormat { ColorFormat Color { get; } float Radius { get; set; } float Transparency { get; set; } }
    public interface ReflectionFormat { float Size { get; set; } float Transparency { get; set; } float Blur { get; set; } float Offset { get; set; } }
    public interface ThemeColorScheme { ThemeColor Colors(MsoThemeColorSchemeIndex Index); }
    public interface Theme { ThemeColorScheme ThemeColorScheme { get; } }
}
