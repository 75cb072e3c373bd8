// Stands in for PowerPoint's shape formats (Microsoft.Office.Interop.PowerPoint): fill, line, colour, text, effects,
// connectors and tags of the in-memory stand-in, stored with the presentation.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using Microsoft.Office.Core;
using Newtonsoft.Json;
using Core = Microsoft.Office.Core;

namespace Microsoft.Office.Interop.PowerPoint
{
    // Colours are PowerPoint RGB integers: red + green * 256 + blue * 65536.
    [JsonObject(MemberSerialization.OptIn)]
    public class ColorFormat : Core.ColorFormat
    {
        [JsonProperty] public int RGB { get; set; }
        [JsonProperty] public float Brightness { get; set; }
        [JsonProperty] public float TintAndShade { get; set; }
        public ColorFormat() { }
        public ColorFormat(int rgb) { RGB = rgb; }
    }

    [JsonObject(MemberSerialization.OptIn)]
    public class GradientStop : Core.GradientStop
    {
        [JsonProperty] public ColorFormat Color { get; private set; } = new ColorFormat();
        Core.ColorFormat Core.GradientStop.Color => Color;
        [JsonProperty] public float Position { get; set; }
        [JsonProperty] public float Transparency { get; set; }
    }

    public class GradientStopList : Core.GradientStops
    {
        readonly List<GradientStop> _stops;
        internal GradientStopList(List<GradientStop> stops) { _stops = stops; }
        public int Count => _stops.Count;
        public GradientStop this[int Index] => _stops[Index - 1];
        Core.GradientStop Core.GradientStops.this[int Index] => this[Index];
        public void Insert(int RGB, float Position, float Transparency = 0, int Index = -1)
        {
            var s = new GradientStop { Position = Position, Transparency = Transparency };
            s.Color.RGB = RGB;
            _stops.Insert(Index < 1 ? _stops.Count : Index - 1, s);
        }
        public void Delete(int Index = -1) => _stops.RemoveAt(Index < 1 ? _stops.Count - 1 : Index - 1);
        public IEnumerator GetEnumerator() => _stops.GetEnumerator();
    }

    [JsonObject(MemberSerialization.OptIn)]
    public class FillFormat : Core.FillFormat
    {
        [JsonProperty] public MsoTriState Visible { get; set; } = MsoTriState.msoTrue;
        /// <summary>
        /// These starting colours are fixed, whereas PowerPoint takes a new shape's fill from the
        /// presentation's theme.
        /// </summary>
        [JsonProperty] public ColorFormat ForeColor { get; private set; } = new ColorFormat(0xC47244);
        Core.ColorFormat Core.FillFormat.ForeColor => ForeColor;
        [JsonProperty] public ColorFormat BackColor { get; private set; } = new ColorFormat(0xFFFFFF);
        [JsonProperty] public float Transparency { get; set; }
        [JsonProperty] public float GradientAngle { get; set; }
        [JsonProperty] public MsoGradientStyle GradientStyle { get; set; }
        [JsonProperty] public int GradientVariant { get; set; }
        [JsonProperty] public MsoPatternType Pattern { get; set; }
        [JsonProperty] public bool Gradient { get; private set; }
        [JsonProperty] List<GradientStop> _stops = new List<GradientStop>();
        public GradientStopList GradientStops => new GradientStopList(_stops);

        public void Solid() { Gradient = false; Visible = MsoTriState.msoTrue; _stops.Clear(); }

        // Variants 3 and 4 mirror the two colours, giving three stops.
        public void TwoColorGradient(MsoGradientStyle Style, int Variant)
        {
            Gradient = true; Visible = MsoTriState.msoTrue; GradientStyle = Style; GradientVariant = Variant;
            _stops.Clear();
            var stops = GradientStops;
            int[] colors = Variant >= 3 ? new[] { ForeColor.RGB, BackColor.RGB, ForeColor.RGB } : new[] { ForeColor.RGB, BackColor.RGB };
            for (int i = 0; i < colors.Length; i++) stops.Insert(colors[i], i / (float)(colors.Length - 1));
        }

        public void Patterned(MsoPatternType Pattern) { this.Pattern = Pattern; Visible = MsoTriState.msoTrue; }
    }

    [JsonObject(MemberSerialization.OptIn)]
    public class LineFormat
    {
        [JsonProperty] public MsoTriState Visible { get; set; } = MsoTriState.msoTrue;
        [JsonProperty] public ColorFormat ForeColor { get; private set; } = new ColorFormat(0x8F522F);
        [JsonProperty] public ColorFormat BackColor { get; private set; } = new ColorFormat(0xFFFFFF);
        [JsonProperty] public float Weight { get; set; } = 1;
        [JsonProperty] public float Transparency { get; set; }
        [JsonProperty] public MsoLineDashStyle DashStyle { get; set; } = MsoLineDashStyle.msoLineSolid;
        [JsonProperty] public MsoLineStyle Style { get; set; } = MsoLineStyle.msoLineSingle;
        [JsonProperty] public MsoArrowheadStyle BeginArrowheadStyle { get; set; } = MsoArrowheadStyle.msoArrowheadNone;
        [JsonProperty] public MsoArrowheadStyle EndArrowheadStyle { get; set; } = MsoArrowheadStyle.msoArrowheadNone;
    }

    [JsonObject(MemberSerialization.OptIn)]
    public class Font
    {
        /// <summary>
        /// The font name, size and colour start from fixed values here, whereas PowerPoint takes
        /// them from the presentation's theme.
        /// </summary>
        [JsonProperty] public string Name { get; set; } = "Calibri";
        [JsonProperty] public float Size { get; set; } = 18;
        [JsonProperty] public MsoTriState Bold { get; set; }
        [JsonProperty] public MsoTriState Italic { get; set; }
        [JsonProperty] public MsoTriState Underline { get; set; }
        [JsonProperty] public ColorFormat Color { get; private set; } = new ColorFormat(0xFFFFFF);
        // What TextFrame2's font fill shows or hides.
        [JsonProperty] internal MsoTriState FillVisible = MsoTriState.msoTrue;
    }

    [JsonObject(MemberSerialization.OptIn)]
    public class ParagraphFormat
    {
        [JsonProperty] public PpParagraphAlignment Alignment { get; set; } = PpParagraphAlignment.ppAlignCenter;
    }

    [JsonObject(MemberSerialization.OptIn)]
    public class TextRange
    {
        [JsonProperty] public string Text { get; set; } = "";
        [JsonProperty] public Font Font { get; private set; } = new Font();
        [JsonProperty] public ParagraphFormat ParagraphFormat { get; private set; } = new ParagraphFormat();
        public int Length => Text.Length;
        // No renderer: the text is measured at half the font size per character and 1.2 lines.
        public float BoundWidth => Text.Split('\r', '\n').Max(l => l.Length) * Font.Size * 0.5f;
        /// <summary>
        /// Splitting on '\r' and '\n' separately counts a \r\n pair as two breaks: "a\r\nb" at size
        /// 18 gives 3 lines, 3 * 18 * 1.2 = 64.8 points high.
        /// </summary>
        public float BoundHeight => Text.Split('\r', '\n').Length * Font.Size * 1.2f;
        /// <summary>
        /// Returns the whole range with the text appended, whereas PowerPoint returns a range
        /// covering only the inserted text.
        /// </summary>
        public TextRange InsertAfter(string NewText = "") { Text += NewText; return this; }
        public void Delete() => Text = "";
        public override string ToString() => Text;
    }

    [JsonObject(MemberSerialization.OptIn)]
    public class TextFrame
    {
        [JsonProperty] public TextRange TextRange { get; private set; } = new TextRange();
        [JsonProperty] public float MarginLeft { get; set; } = 7.2f;
        [JsonProperty] public float MarginRight { get; set; } = 7.2f;
        [JsonProperty] public float MarginTop { get; set; } = 3.6f;
        [JsonProperty] public float MarginBottom { get; set; } = 3.6f;
        [JsonProperty] public MsoTriState WordWrap { get; set; } = MsoTriState.msoTrue;
        [JsonProperty] public PpAutoSize AutoSize { get; set; } = PpAutoSize.ppAutoSizeNone;
        [JsonProperty] public MsoVerticalAnchor VerticalAnchor { get; set; } = MsoVerticalAnchor.msoAnchorMiddle;
        [JsonProperty] public MsoHorizontalAnchor HorizontalAnchor { get; set; } = MsoHorizontalAnchor.msoAnchorNone;
        [JsonProperty] public MsoTextOrientation Orientation { get; set; } = MsoTextOrientation.msoTextOrientationHorizontal;
        public MsoTriState HasText => TextRange.Text.Length > 0 ? MsoTriState.msoTrue : MsoTriState.msoFalse;
    }

    // TextFrame2, TextRange2, Font2 and its fill are views onto the shape's TextFrame.
    public class TextFrame2View : Core.TextFrame2, Core.TextRange2, Core.Font2, Core.FillFormat
    {
        readonly TextFrame _f;
        internal TextFrame2View(TextFrame f) { _f = f; }
        Font F => _f.TextRange.Font;
        public Core.TextRange2 TextRange => this;
        public MsoTriState HasText => _f.HasText;
        public string Text { get => _f.TextRange.Text; set => _f.TextRange.Text = value; }
        public Core.Font2 Font => this;
        public Core.FillFormat Fill => this;
        public float Size { get => F.Size; set => F.Size = value; }
        public MsoTriState Bold { get => F.Bold; set => F.Bold = value; }
        public MsoTriState Italic { get => F.Italic; set => F.Italic = value; }
        public MsoTriState Visible { get => F.FillVisible; set => F.FillVisible = value; }
        public Core.ColorFormat ForeColor => F.Color;
    }

    [JsonObject(MemberSerialization.OptIn)]
    public class ShadowFormat
    {
        [JsonProperty] public MsoTriState Visible { get; set; }
        [JsonProperty] public MsoShadowType Type { get; set; }
    }

    [JsonObject(MemberSerialization.OptIn)]
    public class ThreeDFormat
    {
        [JsonProperty] public MsoTriState Visible { get; set; }
        [JsonProperty] public MsoBevelType BevelTopType { get; set; } = MsoBevelType.msoBevelNone;
    }

    // Glow and reflection of a shape.
    [JsonObject(MemberSerialization.OptIn)]
    public class EffectFormat : Core.GlowFormat, Core.ReflectionFormat
    {
        [JsonProperty] public ColorFormat Color { get; private set; } = new ColorFormat();
        Core.ColorFormat Core.GlowFormat.Color => Color;
        [JsonProperty] public float Radius { get; set; }
        [JsonProperty] public float Transparency { get; set; }
        [JsonProperty] public float Size { get; set; }
        [JsonProperty] public float Blur { get; set; }
        [JsonProperty] public float Offset { get; set; }
    }

    // Connection sites of a shape: 1 top, 2 left, 3 bottom, 4 right (counter-clockwise from the top).
    [JsonObject(MemberSerialization.OptIn)]
    public class ConnectorFormat
    {
        internal Shape Owner;
        [JsonProperty] public MsoConnectorType Type { get; set; } = MsoConnectorType.msoConnectorStraight;
        [JsonProperty] int _beginId, _endId, _beginSite, _endSite;
        public MsoTriState BeginConnected => _beginId > 0 ? MsoTriState.msoTrue : MsoTriState.msoFalse;
        public MsoTriState EndConnected => _endId > 0 ? MsoTriState.msoTrue : MsoTriState.msoFalse;
        public Shape BeginConnectedShape => Find(_beginId);
        public Shape EndConnectedShape => Find(_endId);
        public int BeginConnectionSite => _beginSite;
        public int EndConnectionSite => _endSite;

        Shape Find(int id) => Owner.Slide.AllShapes().FirstOrDefault(s => s.Id == id) ?? throw new System.Runtime.InteropServices.COMException("The connector end is not connected.");

        public void BeginConnect(Shape ConnectedShape, int ConnectionSite) { _beginId = ConnectedShape.Id; _beginSite = ConnectionSite; Route(); }
        public void EndConnect(Shape ConnectedShape, int ConnectionSite) { _endId = ConnectedShape.Id; _endSite = ConnectionSite; Route(); }
        public void BeginDisconnect() => _beginId = 0;
        public void EndDisconnect() => _endId = 0;

        /// <summary>
        /// Every shape gets just these four sites, and any other number, including 0 or 5, gives
        /// the right-hand midpoint; PowerPoint gives some shapes more sites and rejects a site the
        /// shape lacks.
        /// </summary>
        static (float x, float y) Site(Shape s, int site)
        {
            switch (site)
            {
                case 1: return (s.Left + s.Width / 2, s.Top);
                case 2: return (s.Left, s.Top + s.Height / 2);
                case 3: return (s.Left + s.Width / 2, s.Top + s.Height);
                default: return (s.Left + s.Width, s.Top + s.Height / 2);
            }
        }

        // Places the connector between its connected sites.
        void Route()
        {
            // Type is not used: every connector becomes the plain box between its two ends, with
            // no flip to record which end is which, whereas PowerPoint routes elbow and curved
            // connectors along their own paths.
            var b = _beginId > 0 ? Site(BeginConnectedShape, _beginSite) : (Owner.Left, Owner.Top);
            var e = _endId > 0 ? Site(EndConnectedShape, _endSite) : (Owner.Left + Owner.Width, Owner.Top + Owner.Height);
            Owner.Left = Math.Min(b.Item1, e.Item1); Owner.Top = Math.Min(b.Item2, e.Item2);
            Owner.Width = Math.Abs(e.Item1 - b.Item1); Owner.Height = Math.Abs(e.Item2 - b.Item2);
        }
    }

    // PowerPoint keeps tag names upper-case and answers "" for a missing tag.
    [JsonObject(MemberSerialization.OptIn)]
    public class Tags
    {
        [JsonProperty] List<KeyValuePair<string, string>> _tags = new List<KeyValuePair<string, string>>();
        public int Count => _tags.Count;
        public string this[string Name] => _tags.FirstOrDefault(t => t.Key == Name.ToUpperInvariant()).Value ?? "";
        public void Add(string Name, string Value) { Delete(Name); _tags.Add(new KeyValuePair<string, string>(Name.ToUpperInvariant(), Value)); }
        public void Delete(string Name) => _tags.RemoveAll(t => t.Key == Name.ToUpperInvariant());
        public string Name(int Index) => _tags[Index - 1].Key;
        public string Value(int Index) => _tags[Index - 1].Value;
    }
}
