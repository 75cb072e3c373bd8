// Stands in for NetOffice's ExcelApi (NetOffice.ExcelApi, NetOffice.OfficeApi.Enums): an in-memory Excel
// that keeps workbooks of sheets whose cells hold the values and formats written to them, and the
// charts added to them. No window is shown and nothing is drawn.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using NetOffice.ExcelApi.Enums;

namespace NetOffice.OfficeApi.Enums
{
    public enum MsoTriState { msoTrue = -1, msoFalse = 0 }
}

namespace NetOffice.ExcelApi.Enums
{
    public enum XlHAlign { xlHAlignCenter = -4108, xlHAlignLeft = -4131, xlHAlignRight = -4152 }
    public enum XlVAlign { xlVAlignCenter = -4108, xlVAlignTop = -4160, xlVAlignBottom = -4107 }
    public enum XlLineStyle { xlContinuous = 1, xlLineStyleNone = -4142 }
    public enum XlBorderWeight { xlHairline = 1, xlThin = 2, xlMedium = -4138, xlThick = 4 }
    public enum XlChartType { xlBarClustered = 57, xlBarStacked = 58 }
    public enum XlAxisType { xlCategory = 1, xlValue = 2 }
    public enum XlAxisGroup { xlPrimary = 1, xlSecondary = 2 }
    public enum XlTickLabelPosition { xlTickLabelPositionLow = -4134, xlTickLabelPositionNextToAxis = 4 }
    public enum XlLegendPosition { xlLegendPositionBottom = -4107, xlLegendPositionRight = -4152 }
}

namespace NetOffice.ExcelApi
{
    public class Application : IDisposable
    {
        public Workbooks Workbooks { get; }
        public bool Visible { get; set; }
        public bool DisplayAlerts { get; set; } = true;
        public bool ScreenUpdating { get; set; } = true;
        public Application() { Workbooks = new Workbooks(this); }
        /// <summary>
        /// Does nothing here, while NetOffice releases the COM proxies made under the application;
        /// Dispose likewise does nothing.
        /// </summary>
        public void DisposeChildInstances() { }
        public void Dispose() { }
    }

    public class Workbooks : IEnumerable
    {
        readonly Application _app;
        readonly List<Workbook> _books = new List<Workbook>();
        internal Workbooks(Application app) { _app = app; }
        public Workbook Add() { var b = new Workbook(_app); _books.Add(b); return b; }
        public int Count => _books.Count;
        public IEnumerator GetEnumerator() => _books.GetEnumerator();
    }

    public class Workbook
    {
        public Application Application { get; }
        public Sheets Worksheets { get; }
        /// <summary>
        /// The workbook starts with no sheets, unlike Excel, where a new workbook has at least one,
        /// so the first Sheets.Add here gives Sheet1.
        /// </summary>
        internal Workbook(Application app) { Application = app; Worksheets = new Sheets(); }
    }

    public class Sheets : IEnumerable
    {
        readonly List<Worksheet> _sheets = new List<Worksheet>();
        /// <summary>Adds a sheet in front of the others, as Excel does with no arguments.</summary>
        public object Add() { var s = new Worksheet("Sheet" + (_sheets.Count + 1)); _sheets.Insert(0, s); return s; }
        public int Count => _sheets.Count;
        public IEnumerator GetEnumerator() => _sheets.GetEnumerator();
    }

    public class Worksheet
    {
        internal readonly Dictionary<(int r, int c), Dictionary<string, object>> CellStore = new Dictionary<(int, int), Dictionary<string, object>>();
        internal readonly Dictionary<int, double> ColumnWidths = new Dictionary<int, double>();
        readonly ChartObjects _charts = new ChartObjects();
        public string Name { get; set; }
        public Cells Cells { get; }
        internal Worksheet(string name) { Name = name; Cells = new Cells(this); }
        public Range Range(object cell1, object cell2 = null)
        {
            var a = cell1 as Range ?? Parse((string)cell1);
            var b = cell2 == null ? a : cell2 as Range ?? Parse((string)cell2);
            return new Range(this, Math.Min(a.Row, b.Row), Math.Min(a.Column, b.Column), Math.Max(a.LastRow, b.LastRow), Math.Max(a.LastColumn, b.LastColumn)) { Address = cell1 as string };
        }
        public Range this[string address] => Range(address);
        public Columns Columns => new Columns(this);
        public object ChartObjects() => _charts;

        internal static int ColumnNumber(string letters) => letters.ToUpperInvariant().Aggregate(0, (n, ch) => n * 26 + ch - 'A' + 1);

        /// <summary>The bounds of an address such as "B2", "B1:B9" or "B1:B9,E1:F9".</summary>
        Range Parse(string address)
        {
            var cells = Regex.Matches(address, @"([A-Za-z]+)(\d+)").Cast<Match>().Select(m => (r: int.Parse(m.Groups[2].Value), c: ColumnNumber(m.Groups[1].Value))).ToList();
            return new Range(this, cells.Min(x => x.r), cells.Min(x => x.c), cells.Max(x => x.r), cells.Max(x => x.c)) { Address = address };
        }
    }

    public class Cells
    {
        readonly Worksheet _sheet;
        internal Cells(Worksheet sheet) { _sheet = sheet; }
        public Range this[int row, int column] => new Range(_sheet, row, column, row, column);
    }

    public class Columns
    {
        readonly Worksheet _sheet;
        readonly int _first, _last;
        internal Columns(Worksheet sheet, int first = 1, int last = 16384) { _sheet = sheet; _first = first; _last = last; }
        public Range this[object column]
        {
            get
            {
                int c = column is string s ? Worksheet.ColumnNumber(s) : Convert.ToInt32(column);
                return new Range(_sheet, 1, c, 1048576, c);
            }
        }
        /// <summary>Widens each column to its longest text (about one unit per character).</summary>
        public void AutoFit()
        {
            foreach (var g in _sheet.CellStore.Where(x => x.Key.c >= _first && x.Key.c <= _last && x.Value.ContainsKey("Value")).GroupBy(x => x.Key.c))
                _sheet.ColumnWidths[g.Key] = Math.Max(8.43, g.Max(x => Convert.ToString(x.Value["Value"]).Length) + 1);
        }
    }

    public class Range
    {
        internal readonly Worksheet Sheet;
        public int Row { get; }
        public int Column { get; }
        internal int LastRow { get; }
        internal int LastColumn { get; }
        internal string Address { get; set; }
        internal Range(Worksheet sheet, int r1, int c1, int r2, int c2) { Sheet = sheet; Row = r1; Column = c1; LastRow = r2; LastColumn = c2; }

        IEnumerable<(int r, int c)> Keys() { for (int r = Row; r <= LastRow; r++) for (int c = Column; c <= LastColumn; c++) yield return (r, c); }
        /// <summary>
        /// Reads only the top-left cell, so a format read from a block whose cells differ gives
        /// that cell's setting, where Excel gives null.
        /// </summary>
        internal object Get(string key) => Sheet.CellStore.TryGetValue((Row, Column), out var d) && d.TryGetValue(key, out var v) ? v : null;
        internal void Set(string key, object value)
        {
            // A range over more than 65536 rows, such as Columns["B"], sets the key only on cells
            // already stored in its columns, so cells written later lack it; Excel applies a
            // column's format to those cells too.
            if (LastRow - Row > 65535) { foreach (var k in Sheet.CellStore.Keys.Where(k => k.c >= Column && k.c <= LastColumn).ToList()) Sheet.CellStore[k][key] = value; return; }
            foreach (var k in Keys()) Store(k)[key] = value;
        }
        Dictionary<string, object> Store((int, int) k) => Sheet.CellStore.TryGetValue(k, out var d) ? d : Sheet.CellStore[k] = new Dictionary<string, object>();

        /// <summary>One cell's value, or the block's values as a 2-D array; a 2-D array assigned spreads over the block.</summary>
        public object Value
        {
            get
            {
                if (Row == LastRow && Column == LastColumn) return Get("Value");
                var a = new object[LastRow - Row + 1, LastColumn - Column + 1];
                foreach (var k in Keys()) a[k.r - Row, k.c - Column] = Sheet.CellStore.TryGetValue(k, out var d) && d.TryGetValue("Value", out var v) ? v : null;
                return a;
            }
            set
            {
                // An array smaller than the block leaves the extra cells as they were, where Excel
                // fills them with #N/A; an array larger than the block is cut to fit it.
                if (value is object[,] a) { foreach (var k in Keys()) if (k.r - Row < a.GetLength(0) && k.c - Column < a.GetLength(1)) Store(k)["Value"] = a[k.r - Row, k.c - Column]; }
                else Set("Value", value);
            }
        }
        public object NumberFormat { get => Get("NumberFormat"); set => Set("NumberFormat", value); }
        public object HorizontalAlignment { get => Get("HorizontalAlignment"); set => Set("HorizontalAlignment", value); }
        public object VerticalAlignment { get => Get("VerticalAlignment"); set => Set("VerticalAlignment", value); }
        public Font Font => new Font(this, "");
        public Interior Interior => new Interior(this);
        public Borders Borders => new Borders(this);
        public Columns Columns => new Columns(Sheet, Column, LastColumn);
        public object ColumnWidth
        {
            get => Sheet.ColumnWidths.TryGetValue(Column, out var w) ? w : 8.43;
            set { for (int c = Column; c <= LastColumn; c++) Sheet.ColumnWidths[c] = Convert.ToDouble(value); }
        }
        /// <summary>Points: 5.25 per width unit, 15 per row.</summary>
        public object Width => Enumerable.Range(Column, LastColumn - Column + 1).Sum(c => (Sheet.ColumnWidths.TryGetValue(c, out var w) ? w : 8.43) * 5.25);
        public object Height => (LastRow - Row + 1) * 15.0;
        public object BorderAround(object LineStyle, XlBorderWeight Weight) { Set("BorderAround", (LineStyle, Weight)); return true; }
        public Characters Characters(int Start, int Length) => new Characters(this, Start, Length);
    }

    public class Characters
    {
        public Font Font { get; }
        internal Characters(Range range, int start, int length) { Font = new Font(range, $"Characters({start},{length})."); }
    }

    public class Font
    {
        readonly Range _range;
        readonly string _prefix;
        internal Font(Range range, string prefix) { _range = range; _prefix = prefix + "Font."; }
        public object Bold { get => _range.Get(_prefix + "Bold"); set => _range.Set(_prefix + "Bold", value); }
        public object Name { get => _range.Get(_prefix + "Name"); set => _range.Set(_prefix + "Name", value); }
        public object Color { get => _range.Get(_prefix + "Color"); set => _range.Set(_prefix + "Color", value); }
    }

    public class Interior
    {
        readonly Range _range;
        internal Interior(Range range) { _range = range; }
        public object Color { get => _range.Get("Interior.Color"); set => _range.Set("Interior.Color", value); }
    }

    public class Borders
    {
        readonly Range _range;
        internal Borders(Range range) { _range = range; }
        public object LineStyle { get => _range.Get("Borders.LineStyle"); set => _range.Set("Borders.LineStyle", value); }
    }

    public class ChartObjects : IEnumerable
    {
        readonly List<ChartObject> _items = new List<ChartObject>();
        public ChartObject Add(double Left, double Top, double Width, double Height) { var o = new ChartObject(Left, Top, Width, Height); _items.Add(o); return o; }
        public int Count => _items.Count;
        public IEnumerator GetEnumerator() => _items.GetEnumerator();
    }

    public class ChartObject
    {
        public double Left { get; } public double Top { get; } public double Width { get; } public double Height { get; }
        public Chart Chart { get; } = new Chart();
        internal ChartObject(double left, double top, double width, double height) { Left = left; Top = top; Width = width; Height = height; }
    }

    public class Chart
    {
        readonly List<Series> _series = new List<Series>();
        readonly Dictionary<XlAxisType, Axis> _axes = new Dictionary<XlAxisType, Axis>();
        readonly ChartGroup _group = new ChartGroup();
        public XlChartType ChartType { get; set; }
        public bool HasTitle { get; set; }
        public ChartTitle ChartTitle { get; } = new ChartTitle();
        public object ChartStyle { get; set; }
        public Legend Legend { get; } = new Legend();
        public Range SourceData { get; private set; }
        /// <summary>One series per column of the source after its first (category) column.</summary>
        public void SetSourceData(Range Source)
        {
            SourceData = Source;
            // Counts the columns of each "X1:Y9" area, minus one, with at least one series:
            // "A1:C10" gives 2, "A1:A10,C1:D10" gives 2, and a range from Cells, which has no
            // address, gives 1. Excel may take series from rows instead, depending on the block's
            // shape.
            int count = Regex.Matches(Source.Address ?? "", @"([A-Za-z]+)\d+:([A-Za-z]+)\d+").Cast<Match>()
                .Sum(m => Worksheet.ColumnNumber(m.Groups[2].Value) - Worksheet.ColumnNumber(m.Groups[1].Value) + 1) - 1;
            while (_series.Count < Math.Max(count, 1)) _series.Add(new Series());
        }
        public object FullSeriesCollection(object Index) => _series[Convert.ToInt32(Index) - 1];
        public object ChartGroups(object Index) => _group;
        /// <summary>
        /// AxisGroup is ignored, so the secondary and primary groups share one Axis per type, where
        /// Excel keeps separate axes for the secondary group.
        /// </summary>
        public object Axes(object Type, XlAxisGroup AxisGroup = XlAxisGroup.xlPrimary) => _axes.TryGetValue((XlAxisType)Type, out var a) ? a : _axes[(XlAxisType)Type] = new Axis();
    }

    public class ChartTitle { public string Text { get; set; } }
    public class Legend { public XlLegendPosition Position { get; set; } }
    public class ChartGroup { public int GapWidth { get; set; } = 150; }
    public class Series { public string Name { get; set; } public ChartFormat Format { get; } = new ChartFormat(); }
    public class ChartFormat { public FillFormat Fill { get; } = new FillFormat(); }
    public class FillFormat
    {
        public OfficeApi.Enums.MsoTriState Visible { get; set; }
        public ColorFormat ForeColor { get; } = new ColorFormat();
        public float Transparency { get; set; }
        public bool IsSolid { get; private set; }
        public void Solid() => IsSolid = true;
    }
    public class ColorFormat { public int RGB { get; set; } }
    public class Axis
    {
        public object MinimumScale { get; set; }
        public object MaximumScale { get; set; }
        public TickLabels TickLabels { get; } = new TickLabels();
        public XlTickLabelPosition TickLabelPosition { get; set; }
        public bool ReversePlotOrder { get; set; }
    }
    public class TickLabels { public object NumberFormat { get; set; } }
}
