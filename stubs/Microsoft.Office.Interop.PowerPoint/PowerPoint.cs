// Stands in for PowerPoint (Microsoft.Office.Interop.PowerPoint): a plain in-memory application of presentations,
// slides and shapes, saved to and opened from a JSON file of its own. No COM, no rendering.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;
using Microsoft.Office.Core;
using Newtonsoft.Json;
using Core = Microsoft.Office.Core;

namespace Microsoft.Office.Interop.PowerPoint
{
    [ProgId("PowerPoint.Application")]
    public class Application
    {
        public Presentations Presentations { get; }
        internal List<Shape> Clipboard = new List<Shape>();
        internal Dictionary<string, string> Format;
        internal Presentation Active;
        public Application() { Presentations = new Presentations(this); }
        /// <summary>
        /// Name and Version are fixed strings in this stub, while PowerPoint reports the installed
        /// product's name and version.
        /// </summary>
        public string Name => "Microsoft PowerPoint";
        public string Version => "16.0";
        public MsoTriState Visible { get; set; } = MsoTriState.msoTrue;
        public Presentation ActivePresentation => Active ?? throw new COMException("No presentation is currently open.");
        public DocumentWindow ActiveWindow => ActivePresentation.Window;
        /// <summary>
        /// Does nothing in this stub, whereas PowerPoint closes the current undo entry so that
        /// later changes undo as a separate step.
        /// </summary>
        public void StartNewUndoEntry() { }
        /// <summary>
        /// Only closes the open presentations, and the Application object stays usable afterwards,
        /// whereas PowerPoint's Quit ends the application itself.
        /// </summary>
        public void Quit() { foreach (var p in Presentations.ToList()) p.Close(); }

        public event Action<Presentation> NewPresentation, AfterNewPresentation, PresentationOpen, AfterPresentationOpen, PresentationClose;
        public event Action<Selection> WindowSelectionChange;
        public event Action<SlideRange> SlideSelectionChanged, ColorSchemeChanged;
        public event Action<Presentation, DocumentWindow> WindowActivate;

        internal void Opened(Presentation p, bool isNew)
        {
            Active = p;
            if (isNew) { NewPresentation?.Invoke(p); AfterNewPresentation?.Invoke(p); }
            else { PresentationOpen?.Invoke(p); AfterPresentationOpen?.Invoke(p); }
            WindowActivate?.Invoke(p, p.Window);
        }
        internal void Closing(Presentation p)
        {
            PresentationClose?.Invoke(p);
            if (Active == p) Active = Presentations.LastOrDefault(x => x != p);
        }
        internal void SelectionChanged(DocumentWindow w) => WindowSelectionChange?.Invoke(w.Selection);
        internal void SlideChanged(DocumentWindow w) => SlideSelectionChanged?.Invoke(w.Selection.SlideRange);
    }

    public class Presentations : IEnumerable<Presentation>
    {
        readonly Application _app;
        internal readonly List<Presentation> Items = new List<Presentation>();
        internal Presentations(Application app) { _app = app; }
        public int Count => Items.Count;
        public Presentation this[object Index] => Index is string n ? Items.First(p => string.Equals(p.Name, n, StringComparison.OrdinalIgnoreCase)) : Items[Convert.ToInt32(Index) - 1];
        public Application Application => _app;

        /// <summary>
        /// WithWindow is ignored, so every new presentation gets a DocumentWindow and becomes
        /// active. PowerPoint opens it without a window when WithWindow is msoFalse.
        /// </summary>
        public Presentation Add(MsoTriState WithWindow = MsoTriState.msoTrue)
        {
            var p = new Presentation { Name = "Presentation" + (Items.Count + 1) };
            p.Attach(_app);
            _app.Opened(p, true);
            return p;
        }

        /// <summary>
        /// ReadOnly, Untitled and WithWindow are ignored. The file must hold this stub's own JSON,
        /// not a PowerPoint file format.
        /// </summary>
        public Presentation Open(string FileName, MsoTriState ReadOnly = MsoTriState.msoFalse, MsoTriState Untitled = MsoTriState.msoFalse, MsoTriState WithWindow = MsoTriState.msoTrue)
        {
            var p = JsonConvert.DeserializeObject<Presentation>(File.ReadAllText(FileName));
            p.FullName = Path.GetFullPath(FileName);
            p.Name = Path.GetFileName(FileName);
            p.Attach(_app);
            _app.Opened(p, false);
            return p;
        }

        public IEnumerator<Presentation> GetEnumerator() => Items.ToList().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    [JsonObject(MemberSerialization.OptIn)]
    public class Presentation
    {
        [JsonProperty] public PageSetup PageSetup { get; private set; } = new PageSetup();
        [JsonProperty] public Tags Tags { get; private set; } = new Tags();
        [JsonProperty("Slides")] internal List<Slide> SlideList = new List<Slide>();
        [JsonProperty] internal int LastId = 255;
        [JsonProperty("DocumentProperties")] Dictionary<string, object> _docProps = new Dictionary<string, object>();
        readonly DocumentPropertyCollection _props = new DocumentPropertyCollection();

        public Application Application { get; private set; }
        public string Name { get; set; }
        public string FullName { get; internal set; } = "";
        public string Path => FullName.Length == 0 ? "" : System.IO.Path.GetDirectoryName(FullName);
        public MsoTriState Saved { get; set; }
        public Slides Slides => new Slides(this);
        internal DocumentWindow Window;
        public DocumentWindows Windows => new DocumentWindows(Window);
        public Designs Designs => new Designs();
        public Master SlideMaster => new Master();
        public object CustomDocumentProperties => _props;

        internal void Attach(Application app)
        {
            Application = app;
            Window = new DocumentWindow(this);
            if (!app.Presentations.Items.Contains(this)) app.Presentations.Items.Add(this);
            foreach (var s in SlideList) s.Attach(this);
            LastId = SlideList.Select(s => s.SlideID).Concat(SlideList.SelectMany(s => s.AllShapes()).Select(s => s.Id)).DefaultIfEmpty(LastId).Max();
            foreach (var d in _docProps) _props.Add(d.Key, false, null, d.Value);
        }

        public void Save() { if (FullName.Length == 0) throw new COMException("The presentation has no file name."); SaveAs(FullName); }

        /// <summary>
        /// FileFormat and EmbedTrueTypeFonts are ignored, and the file is always written as this
        /// stub's JSON. PowerPoint writes the format that FileFormat asks for.
        /// </summary>
        public void SaveAs(string FileName, PpSaveAsFileType FileFormat = PpSaveAsFileType.ppSaveAsDefault, MsoTriState EmbedTrueTypeFonts = MsoTriState.msoTriStateMixed)
        {
            _docProps = _props.Cast<DocumentProperty>().ToDictionary(d => d.Name, d => d.Value);
            File.WriteAllText(FileName, JsonConvert.SerializeObject(this, Formatting.Indented));
            FullName = System.IO.Path.GetFullPath(FileName); Name = System.IO.Path.GetFileName(FileName);
            Saved = MsoTriState.msoTrue;
        }

        public void Close()
        {
            Application.Closing(this);
            Application.Presentations.Items.Remove(this);
        }

        /// <summary>Lists each slide's shapes (groups with their items) with position, size, colours and text, one line each.</summary>
        public string ListShapes()
        {
            var sb = new StringBuilder();
            foreach (var slide in SlideList)
            {
                sb.AppendLine($"Slide {slide.SlideIndex} (ID {slide.SlideID})");
                foreach (var s in slide.Items) Describe(sb, s, "  ");
            }
            return sb.ToString();
        }

        static string Hex(int rgb) => $"#{rgb & 0xFF:X2}{(rgb >> 8) & 0xFF:X2}{(rgb >> 16) & 0xFF:X2}";

        static void Describe(StringBuilder sb, Shape s, string indent)
        {
            sb.Append($"{indent}{s.Id} \"{s.Name}\" {s.Type}/{s.AutoShapeType} L={s.Left:0.##} T={s.Top:0.##} W={s.Width:0.##} H={s.Height:0.##}");
            sb.Append($" fill={(s.Fill.Visible == MsoTriState.msoFalse ? "none" : Hex(s.Fill.ForeColor.RGB))} line={(s.Line.Visible == MsoTriState.msoFalse ? "none" : Hex(s.Line.ForeColor.RGB))}");
            if (s.TextFrame.TextRange.Text.Length > 0) sb.Append($" text=\"{s.TextFrame.TextRange.Text.Replace("\r", "\\r")}\" font={Hex(s.TextFrame.TextRange.Font.Color.RGB)}");
            if (s.AlternativeText.Length > 0) sb.Append($" alt=\"{s.AlternativeText}\"");
            sb.AppendLine();
            foreach (var c in s.Children) Describe(sb, c, indent + "  ");
        }
    }

    public class DocumentWindows : IEnumerable
    {
        readonly DocumentWindow _w;
        internal DocumentWindows(DocumentWindow w) { _w = w; }
        /// <summary>
        /// Always reports one window and returns it for any Index, where PowerPoint counts the
        /// presentation's real windows and rejects an index out of range.
        /// </summary>
        public int Count => 1;
        public DocumentWindow this[int Index] => _w;
        public IEnumerator GetEnumerator() { yield return _w; }
    }

    public class DocumentWindow
    {
        internal readonly List<Shape> Selected = new List<Shape>();
        internal Slide CurrentSlide;
        internal DocumentWindow(Presentation p) { Presentation = p; }
        public Presentation Presentation { get; }
        public Application Application => Presentation.Application;
        // PowerPoint's main window: a hidden form, so the dialogs an add-in shows over it have an owner.
        static System.Windows.Forms.Form hostWindow;
        public int HWND => (hostWindow ?? (hostWindow = new System.Windows.Forms.Form())).Handle.ToInt32();
        public Selection Selection => new Selection(this);
        public View View => new View(this);
        public void Activate() { Application.Active = Presentation; }

        internal Slide Slide => CurrentSlide != null && CurrentSlide.Presentation == Presentation && Presentation.SlideList.Contains(CurrentSlide) ? CurrentSlide : Presentation.SlideList.FirstOrDefault();

        internal void SelectShapes(IEnumerable<Shape> shapes, bool replace)
        {
            if (replace) Selected.Clear();
            Selected.AddRange(shapes.Where(s => !Selected.Contains(s)));
            var first = Selected.FirstOrDefault()?.Slide;
            if (first != null) CurrentSlide = first;
            Application.SelectionChanged(this);
        }

        internal void SelectSlide(Slide slide)
        {
            Selected.Clear(); CurrentSlide = slide;
            Application.SlideChanged(this);
        }
    }

    public class View
    {
        readonly DocumentWindow _w;
        internal View(DocumentWindow w) { _w = w; }
        public object Slide => _w.Slide;
        public void GotoSlide(int Index) => _w.SelectSlide(_w.Presentation.SlideList[Index - 1]);
    }

    public class Selection
    {
        readonly DocumentWindow _w;
        internal Selection(DocumentWindow w) { _w = w; }
        List<Shape> Live => _w.Selected.Where(s => s.Slide != null && s.Slide.AllShapes().Contains(s)).ToList();
        public PpSelectionType Type => Live.Count > 0 ? PpSelectionType.ppSelectionShapes : _w.Slide != null ? PpSelectionType.ppSelectionSlides : PpSelectionType.ppSelectionNone;
        // Shapes inside groups are reached through ChildShapeRange; ShapeRange holds their groups.
        public ShapeRange ShapeRange => Type == PpSelectionType.ppSelectionShapes ? new ShapeRange(Live.Select(s => s.Group ?? s).Distinct().ToList()) : throw new COMException("Nothing appropriate is currently selected.");
        public MsoTriState HasChildShapeRange => Live.Any(s => s.Group != null) ? MsoTriState.msoTrue : MsoTriState.msoFalse;
        public ShapeRange ChildShapeRange => HasChildShapeRange == MsoTriState.msoTrue ? new ShapeRange(Live.Where(s => s.Group != null).ToList()) : throw new COMException("No shapes in a group are selected.");
        public SlideRange SlideRange => _w.Slide != null ? new SlideRange(new List<Slide> { _w.Slide }) : throw new COMException("No slide is selected.");
        public void Unselect() { _w.Selected.Clear(); _w.Application.SelectionChanged(_w); }
    }

    public class Slides : IEnumerable<Slide>
    {
        readonly Presentation _p;
        internal Slides(Presentation p) { _p = p; }
        public int Count => _p.SlideList.Count;
        public Slide this[object Index] => Index is string n ? _p.SlideList.First(s => s.Name == n) : _p.SlideList[Convert.ToInt32(Index) - 1];
        public Slide FindBySlideID(int SlideID) => _p.SlideList.FirstOrDefault(s => s.SlideID == SlideID) ?? throw new COMException("Item not found: SlideID " + SlideID);
        /// <summary>
        /// AddSlide and Add both ignore the layout, so the new slide starts with no placeholders.
        /// PowerPoint fills it from the chosen layout.
        /// </summary>
        public Slide AddSlide(int Index, CustomLayout pCustomLayout) => Insert(Index);
        public Slide Add(int Index, PpSlideLayout Layout) => Insert(Index);
        public SlideRange Range(object Index = null) => new SlideRange(Index == null ? _p.SlideList.ToList() : Items(Index).ToList());
        IEnumerable<Slide> Items(object index) => index is IEnumerable e && !(index is string) ? e.Cast<object>().Select(i => this[i]) : new[] { this[index] };

        Slide Insert(int index)
        {
            var s = new Slide { SlideID = ++_p.LastId };
            s.Name = "Slide" + s.SlideID;
            _p.SlideList.Insert(Math.Min(Math.Max(index, 1), _p.SlideList.Count + 1) - 1, s);
            s.Attach(_p);
            return s;
        }

        public IEnumerator<Slide> GetEnumerator() => _p.SlideList.ToList().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    [JsonObject(MemberSerialization.OptIn)]
    public class Slide
    {
        [JsonProperty] public int SlideID { get; internal set; }
        [JsonProperty] public string Name { get; set; }
        [JsonProperty] public Tags Tags { get; private set; } = new Tags();
        [JsonProperty("Shapes")] internal List<Shape> Items = new List<Shape>();
        public Presentation Presentation { get; private set; }
        public Application Application => Presentation?.Application;
        public object Parent => Presentation;
        public int SlideIndex => Presentation.SlideList.IndexOf(this) + 1;
        public int SlideNumber => SlideIndex;
        public Shapes Shapes => new Shapes(this);
        public CustomLayout CustomLayout => new CustomLayout();
        public void Select() => Presentation.Window.SelectSlide(this);
        public void Delete() => Presentation.SlideList.Remove(this);

        internal IEnumerable<Shape> AllShapes() => Items.SelectMany(s => s.SelfAndChildren());
        internal void Attach(Presentation p) { Presentation = p; foreach (var s in Items) s.Attach(this, null); }
    }

    public class SlideRange : IEnumerable<Slide>
    {
        readonly List<Slide> _s;
        internal SlideRange(List<Slide> slides) { _s = slides; }
        public int Count => _s.Count;
        public Slide this[object Index] => _s[Convert.ToInt32(Index) - 1];
        Slide First => _s.Count > 0 ? _s[0] : throw new COMException("The slide range is empty.");
        public int SlideID => First.SlideID;
        public int SlideIndex => First.SlideIndex;
        public int SlideNumber => First.SlideNumber;
        public Shapes Shapes => First.Shapes;
        public string Name => First.Name;
        public Tags Tags => First.Tags;
        public void Select() => First.Select();
        public IEnumerator<Slide> GetEnumerator() => _s.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public abstract class ShapeCollection : IEnumerable<Shape>
    {
        internal abstract List<Shape> List { get; }
        public int Count => List.Count;
        public Shape this[object Index] => Index is string n ? List.FirstOrDefault(s => s.Name == n) ?? throw new COMException("Item " + n + " not found in the collection.") : List[Convert.ToInt32(Index) - 1];

        // Index: a position, a name, or an array of either; none for all.
        public ShapeRange Range(object Index = null) => new ShapeRange(Index == null || Index == Type.Missing ? List.ToList()
            : (Index is IEnumerable e && !(Index is string) ? e.Cast<object>() : new[] { Index }).Select(k => this[k]).ToList());

        public IEnumerator<Shape> GetEnumerator() => List.ToList().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class Shapes : ShapeCollection
    {
        readonly Slide _slide;
        internal Shapes(Slide slide) { _slide = slide; }
        internal override List<Shape> List => _slide.Items;
        public object Parent => _slide;

        internal Shape Add(Shape s)
        {
            foreach (var c in s.SelfAndChildren().Where(c => c.Id == 0)) c.Id = ++_slide.Presentation.LastId;
            if (string.IsNullOrEmpty(s.Name) || _slide.Items.Any(x => x.Name == s.Name)) s.Name = Kind(s) + " " + s.Id;
            _slide.Items.Add(s);
            s.Attach(_slide, null);
            return s;
        }

        static string Kind(Shape s)
        {
            switch (s.Type)
            {
                case MsoShapeType.msoGroup: return "Group";
                case MsoShapeType.msoTextBox: return "TextBox";
                case MsoShapeType.msoFreeform: return "Freeform";
                case MsoShapeType.msoLine: return s.Connector == MsoTriState.msoTrue ? "Connector" : "Straight Connector";
                default: return s.AutoShapeType.ToString().Replace("msoShape", "");
            }
        }

        static Shape New(MsoShapeType type, float left, float top, float width, float height)
        {
            var s = new Shape { Type = type };
            s.Left = left; s.Top = top; s.Width = width; s.Height = height;
            return s;
        }

        public Shape AddShape(MsoAutoShapeType Type, float Left, float Top, float Width, float Height)
        {
            var s = New(MsoShapeType.msoAutoShape, Left, Top, Width, Height);
            s.AutoShapeType = Type;
            return Add(s);
        }

        public Shape AddTextbox(MsoTextOrientation Orientation, float Left, float Top, float Width, float Height)
        {
            var s = New(MsoShapeType.msoTextBox, Left, Top, Width, Height);
            s.Fill.Visible = s.Line.Visible = MsoTriState.msoFalse;
            s.TextFrame.Orientation = Orientation;
            s.TextFrame.AutoSize = PpAutoSize.ppAutoSizeShapeToFitText;
            s.TextFrame.VerticalAnchor = MsoVerticalAnchor.msoAnchorTop;
            s.TextFrame.TextRange.ParagraphFormat.Alignment = PpParagraphAlignment.ppAlignLeft;
            s.TextFrame.TextRange.Font.Color.RGB = 0;
            return Add(s);
        }

        public Shape AddLine(float BeginX, float BeginY, float EndX, float EndY)
        {
            var s = New(MsoShapeType.msoLine, Math.Min(BeginX, EndX), Math.Min(BeginY, EndY), Math.Abs(EndX - BeginX), Math.Abs(EndY - BeginY));
            s.AutoShapeType = MsoAutoShapeType.msoShapeMixed;
            s.Fill.Visible = MsoTriState.msoFalse;
            return Add(s);
        }

        public Shape AddConnector(MsoConnectorType Type, float BeginX, float BeginY, float EndX, float EndY)
        {
            var s = AddLine(BeginX, BeginY, EndX, EndY);
            s.Connector = MsoTriState.msoTrue;
            s.ConnectorFormat.Type = Type;
            return s;
        }

        public ShapeRange Paste() => new ShapeRange(_slide.Application.Clipboard.Select(c => Add(c.Clone())).ToList());
        public void SelectAll() => _slide.Presentation.Window.SelectShapes(_slide.Items, true);
    }

    public class GroupShapes : ShapeCollection
    {
        readonly List<Shape> _items;
        internal GroupShapes(List<Shape> items) { _items = items; }
        internal override List<Shape> List => _items;
    }

    // A set of shapes of one slide; single-shape members read and write the first shape, as PowerPoint does for one shape.
    public class ShapeRange : ShapeCollection
    {
        readonly List<Shape> _s;
        internal ShapeRange(List<Shape> shapes) { _s = shapes; }
        internal override List<Shape> List => _s;
        Shape First => _s.Count > 0 ? _s[0] : throw new COMException("The shape range is empty.");
        public string Name { get => First.Name; set => First.Name = value; }
        public int Id => First.Id;
        public MsoShapeType Type => First.Type;
        public float Left { get => _s.Min(s => s.Left); set { var d = value - Left; _s.ForEach(s => s.Left += d); } }
        public float Top { get => _s.Min(s => s.Top); set { var d = value - Top; _s.ForEach(s => s.Top += d); } }
        public float Width { get => First.Width; set => _s.ForEach(s => s.Width = value); }
        public float Height { get => First.Height; set => _s.ForEach(s => s.Height = value); }
        public FillFormat Fill => First.Fill;
        public LineFormat Line => First.Line;
        public TextFrame TextFrame => First.TextFrame;
        public Tags Tags => First.Tags;
        public string AlternativeText { get => First.AlternativeText; set => _s.ForEach(s => s.AlternativeText = value); }
        public GroupShapes GroupItems => First.GroupItems;
        public void Delete() => _s.ToList().ForEach(s => s.Delete());
        public void Select(MsoTriState Replace = MsoTriState.msoTrue) { if (_s.Count > 0) First.Slide.Presentation.Window.SelectShapes(_s, Replace != MsoTriState.msoFalse); }
        public void ZOrder(MsoZOrderCmd ZOrderCmd) => (ZOrderCmd == MsoZOrderCmd.msoSendToBack || ZOrderCmd == MsoZOrderCmd.msoBringForward ? Enumerable.Reverse(_s) : _s).ToList().ForEach(s => s.ZOrder(ZOrderCmd));

        public Shape Group()
        {
            var slide = First.Slide;
            var g = new Shape { Type = MsoShapeType.msoGroup, AutoShapeType = MsoAutoShapeType.msoShapeMixed };
            int at = _s.Max(s => slide.Items.IndexOf(s));
            g.Children.AddRange(slide.Items.Where(_s.Contains));
            g.FitToChildren();
            new Shapes(slide).Add(g);
            slide.Items.Remove(g);
            slide.Items.Insert(at + 1, g);
            slide.Items.RemoveAll(_s.Contains);
            g.Attach(slide, null);
            return g;
        }

        public ShapeRange Ungroup() => new ShapeRange(_s.SelectMany(s => s.Ungroup()).ToList());

        public void Align(MsoAlignCmd AlignCmd, MsoTriState RelativeTo)
        {
            var ps = First.Slide.Presentation.PageSetup;
            bool slide = RelativeTo != MsoTriState.msoFalse;
            float l = slide ? 0 : _s.Min(s => s.Left), t = slide ? 0 : _s.Min(s => s.Top);
            float r = slide ? ps.SlideWidth : _s.Max(s => s.Left + s.Width), b = slide ? ps.SlideHeight : _s.Max(s => s.Top + s.Height);
            foreach (var s in _s)
                switch (AlignCmd)
                {
                    case MsoAlignCmd.msoAlignLefts: s.Left = l; break;
                    case MsoAlignCmd.msoAlignCenters: s.Left = (l + r - s.Width) / 2; break;
                    case MsoAlignCmd.msoAlignRights: s.Left = r - s.Width; break;
                    case MsoAlignCmd.msoAlignTops: s.Top = t; break;
                    case MsoAlignCmd.msoAlignMiddles: s.Top = (t + b - s.Height) / 2; break;
                    case MsoAlignCmd.msoAlignBottoms: s.Top = b - s.Height; break;
                }
        }

        // The outline is not computed: the merged freeform takes the bounds and format of the primary (first) shape.
        public void MergeShapes(MsoMergeCmd MergeCmd, Shape PrimaryShape = null)
        {
            var p = PrimaryShape ?? First;
            var slide = p.Slide;
            var f = p.Clone();
            f.Type = MsoShapeType.msoFreeform; f.Name = null; f.Children.Clear();
            if (MergeCmd == MsoMergeCmd.msoMergeUnion || MergeCmd == MsoMergeCmd.msoMergeCombine || MergeCmd == MsoMergeCmd.msoMergeFragment)
            {
                float l = _s.Min(s => s.Left), t = _s.Min(s => s.Top);
                f.Width = _s.Max(s => s.Left + s.Width) - l; f.Height = _s.Max(s => s.Top + s.Height) - t; f.Left = l; f.Top = t;
            }
            int at = slide.Items.IndexOf(p);
            _s.ToList().ForEach(s => slide.Items.Remove(s));
            new Shapes(slide).Add(f);
            slide.Items.Remove(f);
            slide.Items.Insert(Math.Min(Math.Max(at, 0), slide.Items.Count), f);
        }

    }

    // One design with one master; the theme colours are those of the Office theme.
    public class Designs : IEnumerable
    {
        public int Count => 1;
        public Design this[object Index] => new Design();
        public IEnumerator GetEnumerator() { yield return new Design(); }
    }

    public class Design { public Master SlideMaster => new Master(); }

    public class Master
    {
        public CustomLayouts CustomLayouts => new CustomLayouts();
        public Core.Theme Theme => new OfficeTheme();
    }

    public class CustomLayouts
    {
        /// <summary>
        /// The count is fixed at 11 and any index yields a new, empty layout. In PowerPoint the
        /// count and the layouts come from the presentation's slide master.
        /// </summary>
        public int Count => 11;
        public CustomLayout this[object Index] => new CustomLayout { Index = Convert.ToInt32(Index) };
    }

    public class CustomLayout { public int Index { get; internal set; } = 1; }

    public class OfficeTheme : Core.Theme, Core.ThemeColorScheme
    {
        static readonly int[] Rgb = { 0x000000, 0xFFFFFF, 0x7A4A4A, 0xE7E6E7, 0xC47244, 0x317DED, 0xA5A5A5, 0x00C0FF, 0xC69B5B, 0x47AD70, 0xC1630E, 0x7A4F95 };
        public Core.ThemeColorScheme ThemeColorScheme => this;
        public Core.ThemeColor Colors(MsoThemeColorSchemeIndex Index) => new ThemeColorValue { RGB = Rgb[(int)Index - 1], ThemeColorSchemeIndex = Index };
    }

    public class ThemeColorValue : Core.ThemeColor
    {
        public int RGB { get; set; }
        public MsoThemeColorSchemeIndex ThemeColorSchemeIndex { get; internal set; }
        /// <summary>
        /// Parent and Application give null and Creator gives 0 here, whereas PowerPoint returns
        /// the owning objects and its creator code.
        /// </summary>
        public object Parent => null;
        public object Application => null;
        public int Creator => 0;
    }
}
