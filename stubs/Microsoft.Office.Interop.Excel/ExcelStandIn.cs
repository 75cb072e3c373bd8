// Stands in for Excel itself: a plain in-memory Excel implementing the interop types of Interop.cs, whose workbooks are
// EPPlus 4.5.3.3 packages (opened from and saved to .xlsx). It stores what it is told and answers what it holds; it does
// not calculate, and Run records the macro asked for (there is no VBA here) once the named workbook is open.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using OfficeOpenXml;
using OfficeOpenXml.Style;

namespace Microsoft.Office.Interop.Excel
{
    [ProgId("Excel.Application"), ComVisible(true)]
    public class ApplicationClass : Application
    {
        readonly WorkbooksClass workbooks;
        internal WorkbookClass active;

        static readonly List<ApplicationClass> running = new List<ApplicationClass>();
        /// <summary>The Excel instances started in this process, oldest first, as the running object table lists them.</summary>
        public static ApplicationClass[] Running { get { lock (running) return running.ToArray(); } }

        public ApplicationClass() { workbooks = new WorkbooksClass(this); lock (running) running.Add(this); }

        /// <summary>The macros the add-in ran, as "book!macro", in order.</summary>
        public List<string> RanMacros { get; } = new List<string>();
        public Workbooks Workbooks => workbooks;
        public Workbook ActiveWorkbook => active;
        public dynamic ActiveSheet => active?.ActiveSheet;
        public Range ActiveCell => active?.ActiveSheet.ActiveCell;
        public dynamic Selection => active?.ActiveSheet.Selection;
        public Window ActiveWindow => active?.Window;
        public Sheets Sheets => active?.Sheets;
        public XlCalculation Calculation { get; set; } = XlCalculation.xlCalculationAutomatic;
        public bool ScreenUpdating { get; set; } = true;
        public bool DisplayAlerts { get; set; } = true;
        public bool Visible { get; set; }
        /// <summary>
        /// Always 0 here, unlike Excel, whose Hwnd is its main window's handle; WindowClass.Hwnd
        /// gives a hidden form's handle instead.
        /// </summary>
        public int Hwnd => 0;

        /// <summary>
        /// Scroll is ignored, and a string is read as an A1 address on the active sheet, where
        /// Excel reads an R1C1-style reference.
        /// </summary>
        public void Goto(object Reference = null, object Scroll = null)
        {
            if (Reference is RangeClass r) { r.Sheet.Activate(); r.Select(); return; }
            var sheet = active?.ActiveSheet ?? throw new InvalidOperationException("No workbook is open.");
            RangeAccessorClass.Parse(sheet, Reference as string).Select();
        }

        /// <summary>
        /// No macro runs and the result is null; a "book!macro" name with no open book of that name
        /// throws ArgumentException first.
        /// </summary>
        public dynamic Run(object Macro)
        {
            var name = Convert.ToString(Macro);
            int bang = name.IndexOf('!');
            if (bang > 0) _ = workbooks[name.Substring(0, bang)];
            RanMacros.Add(name);
            return null;
        }
    }

    public class WorkbooksClass : Workbooks
    {
        internal readonly ApplicationClass App;
        internal readonly List<WorkbookClass> Books = new List<WorkbookClass>();
        int created;

        internal WorkbooksClass(ApplicationClass app) { App = app; }

        public int Count => Books.Count;

        public Workbook this[object Index] => Index is string name
            ? Books.Find(b => string.Equals(b.Name, name, StringComparison.OrdinalIgnoreCase)) ?? throw new ArgumentException("Subscript out of range: " + name)
            : Books[Convert.ToInt32(Index) - 1];

        /// <summary>
        /// Template is ignored, unlike Excel, which can build the book from a template file; the
        /// new book holds one sheet and has no file until SaveAs.
        /// </summary>
        public Workbook Add(object Template = null)
        {
            var book = new WorkbookClass(App, new ExcelPackage(), null, "Book" + ++created);
            book.Sheets.Add();
            return Opened(book);
        }

        /// <summary>
        /// UpdateLinks and ReadOnly are ignored; a book already open at the same full path (any
        /// case) is returned without rereading the file.
        /// </summary>
        public Workbook Open(string Filename, object UpdateLinks = null, object ReadOnly = null)
        {
            var full = Path.GetFullPath(Filename);
            var open = Books.Find(b => string.Equals(b.FullName, full, StringComparison.OrdinalIgnoreCase));
            if (open != null) return open;
            if (!File.Exists(full)) throw new FileNotFoundException("'" + Filename + "' could not be found.", full);
            return Opened(new WorkbookClass(App, new ExcelPackage(new FileInfo(full)), full, Path.GetFileName(full)));
        }

        WorkbookClass Opened(WorkbookClass book)
        {
            Books.Add(book);
            // An add-in workbook (.xlam, .xla) opens hidden and does not become the active workbook.
            if (!book.Name.EndsWith(".xlam", StringComparison.OrdinalIgnoreCase) && !book.Name.EndsWith(".xla", StringComparison.OrdinalIgnoreCase)) book.Activate();
            return book;
        }

        public IEnumerator GetEnumerator() => Books.ToList().GetEnumerator();
    }

    public class WorkbookClass : Workbook
    {
        internal readonly ApplicationClass App;
        internal readonly ExcelPackage Package;
        readonly Dictionary<ExcelWorksheet, WorksheetClass> wrappers = new Dictionary<ExcelWorksheet, WorksheetClass>();
        WorksheetClass activeSheet;
        internal int SheetsMade;

        internal WorkbookClass(ApplicationClass app, ExcelPackage package, string fullName, string name)
        {
            App = app; Package = package; FullName = fullName ?? name; Name = name;
            Sheets = new SheetsClass(this);
            Window = new WindowClass(this);
        }

        public string Name { get; private set; }
        public string FullName { get; private set; }
        public Sheets Worksheets => Sheets;
        public Sheets Sheets { get; }
        internal WindowClass Window { get; }

        internal WorksheetClass ActiveSheet
        {
            // After the active sheet is deleted, this gives the first sheet, where Excel activates
            // a sheet next to the deleted one.
            get => activeSheet != null && Package.Workbook.Worksheets.Contains(activeSheet.Ws) ? activeSheet : Wrap(Package.Workbook.Worksheets.FirstOrDefault());
            set => activeSheet = value;
        }

        internal WorksheetClass Wrap(ExcelWorksheet ws)
        {
            if (ws == null) return null;
            if (!wrappers.TryGetValue(ws, out var w)) wrappers[ws] = w = new WorksheetClass(this, ws);
            return w;
        }

        public void Activate() => App.active = this;

        public void Save()
        {
            if (!Path.IsPathRooted(FullName)) throw new InvalidOperationException(Name + " has not been saved to a file yet.");
            Package.SaveAs(new FileInfo(FullName));
        }

        public void SaveAs(object Filename)
        {
            FullName = Path.GetFullPath(Convert.ToString(Filename));
            Name = Path.GetFileName(FullName);
            Package.SaveAs(new FileInfo(FullName));
        }

        /// <summary>
        /// RouteWorkbook and DisplayAlerts play no part: with neither SaveChanges nor Filename,
        /// changes are dropped without the prompt Excel shows.
        /// </summary>
        public void Close(object SaveChanges = null, object Filename = null, object RouteWorkbook = null)
        {
            if (Filename is string f && f.Length > 0) SaveAs(f);
            else if (SaveChanges is bool save && save) Save();
            var books = ((WorkbooksClass)App.Workbooks).Books;
            books.Remove(this);
            if (App.active == this) App.active = books.LastOrDefault();
        }
    }

    public class SheetsClass : Sheets
    {
        readonly WorkbookClass book;
        internal SheetsClass(WorkbookClass book) { this.book = book; }
        ExcelWorksheets All => book.Package.Workbook.Worksheets;

        public int Count => All.Count;

        public dynamic this[object Index] => book.Wrap(Index is string name ? All[name] ?? throw new ArgumentException("Subscript out of range: " + name) : All[Convert.ToInt32(Index)]);

        /// <summary>
        /// Count and Type are ignored, so exactly one worksheet is added, where Excel adds Count
        /// sheets.
        /// </summary>
        public dynamic Add(object Before = null, object After = null, object Count = null, object Type = null)
        {
            string name;
            do name = "Sheet" + ++book.SheetsMade; while (All[name] != null);
            var sheet = book.Wrap(All.Add(name));
            Place(name, Before, After, book.ActiveSheet);
            sheet.Activate();
            return sheet;
        }

        /// <summary>Moves the named sheet before Before, or after After, or else before the fallback sheet (Excel's default).</summary>
        internal void Place(string name, object before, object after, WorksheetClass fallback)
        {
            if (before is WorksheetClass b) All.MoveBefore(name, b.Name);
            else if (after is WorksheetClass a) All.MoveAfter(name, a.Name);
            else if (fallback != null && fallback.Name != name) All.MoveBefore(name, fallback.Name);
        }

        public IEnumerator GetEnumerator() => All.Select(book.Wrap).ToList().GetEnumerator();
    }

    public class WorksheetClass : Worksheet
    {
        internal readonly WorkbookClass Book;
        internal readonly ExcelWorksheet Ws;
        internal RangeClass Selection, ActiveCell;

        internal WorksheetClass(WorkbookClass book, ExcelWorksheet ws)
        {
            Book = book; Ws = ws;
            Selection = ActiveCell = new RangeClass(this, 1, 1, 1, 1);
        }

        public string Name { get => Ws.Name; set => Ws.Name = value; }
        public Range Cells => new RangeClass(this, 1, 1, ExcelPackage.MaxRows, ExcelPackage.MaxColumns);
        public Range Columns => new RangeClass(this, 1, 1, ExcelPackage.MaxRows, ExcelPackage.MaxColumns, RangeClass.Kind.Columns);
        public Range Rows => new RangeClass(this, 1, 1, ExcelPackage.MaxRows, ExcelPackage.MaxColumns, RangeClass.Kind.Rows);
        public Range UsedRange => Ws.Dimension == null ? new RangeClass(this, 1, 1, 1, 1)
            : new RangeClass(this, Ws.Dimension.Start.Row, Ws.Dimension.Start.Column, Ws.Dimension.End.Row, Ws.Dimension.End.Column);
        public RangeAccessor Range => new RangeAccessorClass(this);

        public void Activate()
        {
            Book.ActiveSheet = this;
            Book.Activate();
        }

        public void Delete()
        {
            var all = Book.Package.Workbook.Worksheets;
            if (all.Count == 1) throw new InvalidOperationException("A workbook must contain at least one visible worksheet.");
            all.Delete(Ws);
        }

        /// <summary>Copies the sheet before Before or after After (in that sheet's workbook), or else into a new workbook.</summary>
        public void Copy(object Before = null, object After = null)
        {
            var target = (Before ?? After) as WorksheetClass;
            var book = target?.Book ?? (WorkbookClass)Book.App.Workbooks.Add();
            var all = book.Package.Workbook.Worksheets;
            string name = Name;
            for (int n = 2; all[name] != null; n++) name = Name + " (" + n + ")";
            var copy = book.Wrap(all.Add(name, Ws));
            if (target == null) all.Delete(1);
            else ((SheetsClass)book.Sheets).Place(name, Before, After, null);
            copy.Activate();
        }
    }

    public class RangeAccessorClass : RangeAccessor
    {
        readonly WorksheetClass sheet;
        internal RangeAccessorClass(WorksheetClass sheet) { this.sheet = sheet; }

        public Range this[object Cell1, object Cell2 = null]
        {
            get
            {
                var a = Cell1 as RangeClass ?? Parse(sheet, Convert.ToString(Cell1));
                var b = Cell2 == null ? a : Cell2 as RangeClass ?? Parse(sheet, Convert.ToString(Cell2));
                return new RangeClass(sheet, Math.Min(a.R1, b.R1), Math.Min(a.C1, b.C1), Math.Max(a.R2, b.R2), Math.Max(a.C2, b.C2));
            }
        }

        internal static RangeClass Parse(WorksheetClass sheet, string address)
        {
            if (string.IsNullOrWhiteSpace(address) || !ExcelAddressBase.IsValidAddress(address.Replace("$", "")))
                throw new ArgumentException("Reference isn't valid: " + address);
            var a = new ExcelAddressBase(address.Replace("$", ""));
            return new RangeClass(sheet, a.Start.Row, a.Start.Column, a.End.Row, a.End.Column);
        }
    }

    public class RangeClass : Range
    {
        internal enum Kind { Cells, Columns, Rows }
        internal readonly WorksheetClass Sheet;
        internal readonly int R1, C1, R2, C2;
        readonly Kind kind;
        readonly List<(int r, int c)> only;

        internal RangeClass(WorksheetClass sheet, int r1, int c1, int r2, int c2, Kind kind = Kind.Cells, List<(int, int)> only = null)
        {
            Sheet = sheet; R1 = r1; C1 = c1; R2 = r2; C2 = c2; this.kind = kind; this.only = only;
        }

        ExcelWorksheet Ws => Sheet.Ws;
        ExcelRange Area => Ws.Cells[R1, C1, R2, C2];
        bool WholeColumns => R1 == 1 && R2 == ExcelPackage.MaxRows;
        bool WholeRows => C1 == 1 && C2 == ExcelPackage.MaxColumns;
        RangeClass Sub(int r1, int c1, int r2, int c2) => new RangeClass(Sheet, r1, c1, r2, c2);

        IEnumerable<(int r, int c)> CellList()
        {
            if (only != null) return only;
            return from r in Enumerable.Range(R1, R2 - R1 + 1) from c in Enumerable.Range(C1, C2 - C1 + 1) select (r, c);
        }

        /// <summary>The styles to set: whole columns' or whole rows' own styles, else the cells'.</summary>
        IEnumerable<ExcelStyle> Styles()
        {
            if (WholeColumns) return Enumerable.Range(C1, C2 - C1 + 1).Select(c => Ws.Column(c).Style);
            if (WholeRows) return Enumerable.Range(R1, R2 - R1 + 1).Select(r => Ws.Row(r).Style);
            return new[] { Area.Style };
        }

        ExcelStyle FirstStyle => Ws.Cells[R1, C1].Style;

        public dynamic this[object RowIndex, object ColumnIndex = null]
        {
            get
            {
                if (kind == Kind.Columns)
                {
                    if (RowIndex is string cols) { var a = new ExcelAddressBase(cols.Contains(":") ? cols : cols + ":" + cols); return new RangeClass(Sheet, R1, a.Start.Column, R2, a.End.Column); }
                    int c = C1 + Convert.ToInt32(RowIndex) - 1;
                    return Sub(R1, c, R2, c);
                }
                if (kind == Kind.Rows)
                {
                    if (RowIndex is string rows) { var p = rows.Split(':'); return Sub(int.Parse(p[0]), C1, int.Parse(p[p.Length - 1]), C2); }
                    int r = R1 + Convert.ToInt32(RowIndex) - 1;
                    return Sub(r, C1, r, C2);
                }
                if (ColumnIndex == null)
                {
                    // Counts cells row by row as Excel does, but an index past the last cell
                    // throws, where Excel carries on beyond the range.
                    var cell = CellList().ElementAt(Convert.ToInt32(RowIndex) - 1);
                    return Sub(cell.r, cell.c, cell.r, cell.c);
                }
                int row = R1 + Convert.ToInt32(RowIndex) - 1, col = C1 + Convert.ToInt32(ColumnIndex) - 1;
                return Sub(row, col, row, col);
            }
        }

        public dynamic Value
        {
            get
            {
                if (R1 == R2 && C1 == C2) return Ws.Cells[R1, C1].Value;
                var values = Array.CreateInstance(typeof(object), new[] { R2 - R1 + 1, C2 - C1 + 1 }, new[] { 1, 1 });
                foreach (var (r, c) in CellList()) values.SetValue(Ws.Cells[r, c].Value, r - R1 + 1, c - C1 + 1);
                return values;
            }
            set
            {
                // Strings stay text even when they read as numbers or dates, which Excel converts
                // on entry.
                object v = value;
                // The array is written from the top-left cell at its own size, where Excel fills
                // exactly the range, dropping extras and writing #N/A where the array runs short;
                // a one-dimensional array goes whole into each cell rather than across a row.
                if (v is Array grid && grid.Rank == 2)
                {
                    int lr = grid.GetLowerBound(0), lc = grid.GetLowerBound(1);
                    for (int r = 0; r < grid.GetLength(0); r++)
                        for (int c = 0; c < grid.GetLength(1); c++) Ws.Cells[R1 + r, C1 + c].Value = CellValue(grid.GetValue(lr + r, lc + c));
                }
                else foreach (var (r, c) in CellList()) Ws.Cells[r, c].Value = CellValue(v);
            }
        }

        /// <summary>As Excel stores a typed value: a leading apostrophe only marks text.</summary>
        static object CellValue(object v) => v is string s && s.StartsWith("'") ? s.Substring(1) : v;

        /// <summary>
        /// Same as Value here, whereas Excel's Value2 gives dates and currency as plain doubles.
        /// </summary>
        public dynamic Value2 { get => Value; set => Value = value; }

        public dynamic Text
        {
            get
            {
                var texts = CellList().Select(p => Ws.Cells[p.r, p.c].Text).Distinct().Take(2).ToList();
                return texts.Count == 1 ? texts[0] : null;
            }
        }

        public int Row => R1;
        public int Column => C1;
        /// <summary>
        /// On the whole sheet the figure is capped at int.MaxValue, where Excel's Count raises an
        /// overflow error.
        /// </summary>
        public int Count => kind == Kind.Columns ? C2 - C1 + 1 : kind == Kind.Rows ? R2 - R1 + 1
            : only?.Count ?? (int)Math.Min((long)(R2 - R1 + 1) * (C2 - C1 + 1), int.MaxValue);
        public Range Columns => new RangeClass(Sheet, R1, C1, R2, C2, Kind.Columns);
        public Range Rows => new RangeClass(Sheet, R1, C1, R2, C2, Kind.Rows);
        public Range EntireRow => new RangeClass(Sheet, R1, 1, R2, ExcelPackage.MaxColumns, Kind.Rows);
        public Range EntireColumn => new RangeClass(Sheet, 1, C1, ExcelPackage.MaxRows, C2, Kind.Columns);

        /// <summary>
        /// Reads the first column only (RowHeight the first row), where Excel gives null when the
        /// sizes differ.
        /// </summary>
        public dynamic ColumnWidth
        {
            get => Ws.Column(C1).Width;
            set { for (int c = C1; c <= C2; c++) Ws.Column(c).Width = Convert.ToDouble(value); }
        }

        public dynamic RowHeight
        {
            get => Ws.Row(R1).Height;
            set { for (int r = R1; r <= R2; r++) Ws.Row(r).Height = Convert.ToDouble(value); }
        }

        /// <summary>
        /// A range that is not whole columns hides its rows, where Excel accepts Hidden only on
        /// entire rows or columns.
        /// </summary>
        public dynamic Hidden
        {
            get => WholeColumns ? Ws.Column(C1).Hidden : Ws.Row(R1).Hidden;
            set
            {
                if (WholeColumns) for (int c = C1; c <= C2; c++) Ws.Column(c).Hidden = (bool)value;
                else for (int r = R1; r <= R2; r++) Ws.Row(r).Hidden = (bool)value;
            }
        }

        /// <summary>
        /// The getter reads the top-left cell, as do the alignment, WrapText, Bold and Color
        /// getters, where Excel gives null when the cells differ.
        /// </summary>
        public dynamic NumberFormat
        {
            get => FirstStyle.Numberformat.Format;
            set { foreach (var s in Styles()) s.Numberformat.Format = Convert.ToString(value, CultureInfo.InvariantCulture); }
        }

        /// <summary>
        /// Only these alignments are known: setting another value throws KeyNotFoundException, and
        /// reading a cell aligned otherwise throws from First.
        /// </summary>
        static readonly Dictionary<int, ExcelHorizontalAlignment> hAligns = new Dictionary<int, ExcelHorizontalAlignment>
        {
            [(int)XlHAlign.xlHAlignCenter] = ExcelHorizontalAlignment.Center, [(int)XlHAlign.xlHAlignLeft] = ExcelHorizontalAlignment.Left,
            [(int)XlHAlign.xlHAlignRight] = ExcelHorizontalAlignment.Right, [(int)XlHAlign.xlHAlignGeneral] = ExcelHorizontalAlignment.General,
        };

        static readonly Dictionary<int, ExcelVerticalAlignment> vAligns = new Dictionary<int, ExcelVerticalAlignment>
        {
            [(int)XlVAlign.xlVAlignCenter] = ExcelVerticalAlignment.Center, [(int)XlVAlign.xlVAlignTop] = ExcelVerticalAlignment.Top,
            [(int)XlVAlign.xlVAlignBottom] = ExcelVerticalAlignment.Bottom,
        };

        public dynamic HorizontalAlignment
        {
            get => hAligns.First(p => p.Value == FirstStyle.HorizontalAlignment).Key;
            set { foreach (var s in Styles()) s.HorizontalAlignment = hAligns[Convert.ToInt32(value)]; }
        }

        public dynamic VerticalAlignment
        {
            get => vAligns.First(p => p.Value == FirstStyle.VerticalAlignment).Key;
            set { foreach (var s in Styles()) s.VerticalAlignment = vAligns[Convert.ToInt32(value)]; }
        }

        public dynamic WrapText
        {
            get => FirstStyle.WrapText;
            set { foreach (var s in Styles()) s.WrapText = Convert.ToBoolean(value); }
        }

        public Font Font => new FontClass(this);
        public Interior Interior => new InteriorClass(this);
        public Borders Borders => new BorderClass(this, null);

        /// <summary>
        /// Across is ignored: the area becomes one merged cell, where Excel merges each row
        /// separately when Across is true.
        /// </summary>
        public dynamic Merge(object Across = null) { Area.Merge = true; return null; }

        public Comment AddComment(object Text = null) => new CommentClass(Ws.Cells[R1, C1].AddComment(Convert.ToString(Text), "Excel"));

        /// <summary>
        /// Selects on a sheet that is not active and does not activate it, where Excel fails unless
        /// the sheet is active.
        /// </summary>
        public dynamic Select()
        {
            Sheet.Selection = this;
            Sheet.ActiveCell = Sub(R1, C1, R1, C1);
            return true;
        }

        public dynamic Activate()
        {
            Sheet.ActiveCell = Sub(R1, C1, R1, C1);
            return true;
        }

        public dynamic AutoFit()
        {
            if (kind == Kind.Rows) for (int r = R1; r <= R2; r++) Ws.Row(r).CustomHeight = false;
            else Area.AutoFitColumns();
            return true;
        }

        /// <summary>
        /// All arguments are ignored: the area only gets filter buttons and no row is hidden.
        /// </summary>
        public dynamic AutoFilter(object Field = null, object Criteria1 = null, XlAutoFilterOperator Operator = XlAutoFilterOperator.xlAnd, object Criteria2 = null, object VisibleDropDown = null)
        {
            Area.AutoFilter = true;
            return true;
        }

        /// <summary>The visible cells of this range within the used range; none found throws, as in Excel.</summary>
        public Range SpecialCells(XlCellType Type, object Value = null)
        {
            var used = Ws.Dimension;
            var cells = used == null ? new List<(int, int)>() : CellList()
                .Where(p => p.r >= used.Start.Row && p.r <= used.End.Row && p.c >= used.Start.Column && p.c <= used.End.Column)
                .Where(p => !Ws.Row(p.r).Hidden && !Ws.Column(p.c).Hidden).ToList();
            if (cells.Count == 0) throw new InvalidOperationException("No cells were found.");
            return new RangeClass(Sheet, R1, C1, R2, C2, Kind.Cells, cells);
        }

        public IEnumerator GetEnumerator()
        {
            if (kind == Kind.Columns) return Enumerable.Range(C1, C2 - C1 + 1).Select(c => Sub(R1, c, R2, c)).GetEnumerator();
            if (kind == Kind.Rows) return Enumerable.Range(R1, R2 - R1 + 1).Select(r => Sub(r, C1, r, C2)).GetEnumerator();
            return CellList().Select(p => Sub(p.r, p.c, p.r, p.c)).GetEnumerator();
        }

        public class FontClass : Font
        {
            readonly RangeClass range;
            internal FontClass(RangeClass range) { this.range = range; }
            public dynamic Bold { get => range.FirstStyle.Font.Bold; set { foreach (var s in range.Styles()) s.Font.Bold = Convert.ToBoolean(value); } }
        }

        public class InteriorClass : Interior
        {
            readonly RangeClass range;
            internal InteriorClass(RangeClass range) { this.range = range; }

            /// <summary>An OLE colour (BGR integer, as Excel takes it) or a System.Drawing.Color.</summary>
            public dynamic Color
            {
                get { var rgb = range.FirstStyle.Fill.BackgroundColor.Rgb; return string.IsNullOrEmpty(rgb) ? 16777215 : System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.FromArgb(int.Parse(rgb, NumberStyles.HexNumber))); }
                set
                {
                    object v = value;
                    var color = v is System.Drawing.Color c ? c : System.Drawing.ColorTranslator.FromOle(Convert.ToInt32(v));
                    foreach (var s in range.Styles()) { s.Fill.PatternType = ExcelFillStyle.Solid; s.Fill.BackgroundColor.SetColor(color); }
                }
            }
        }

        public class CommentClass : Comment
        {
            readonly ExcelComment comment;
            internal CommentClass(ExcelComment comment) { this.comment = comment; }
            /// <summary>
            /// Start and Overwrite are ignored: given text replaces the whole comment, where Excel
            /// inserts it at Start unless Overwrite is true.
            /// </summary>
            public string Text(object Text = null, object Start = null, object Overwrite = null)
            {
                if (Text != null) comment.Text = Convert.ToString(Text);
                return comment.Text;
            }
        }

        /// <summary>One edge (or inside lines) of the range, or all of its borders when index is null.</summary>
        public class BorderClass : Borders
        {
            readonly RangeClass range;
            readonly XlBordersIndex? index;
            object lineStyle = XlLineStyle.xlLineStyleNone, weight = XlBorderWeight.xlThin;
            internal BorderClass(RangeClass range, XlBordersIndex? index) { this.range = range; this.index = index; }

            public Border this[XlBordersIndex Index] => new BorderClass(range, Index);
            public dynamic LineStyle { get => lineStyle; set { lineStyle = value; Apply(); } }
            public dynamic Weight { get => weight; set { weight = value; Apply(); } }
            /// <summary>
            /// Only stored; no colour reaches the cells, unlike Excel.
            /// </summary>
            public dynamic ColorIndex { get; set; }
            public dynamic TintAndShade { get; set; }

            void Apply()
            {
                // Any style but none draws a solid line sized by weight, so Excel's dashed, dotted
                // and double styles come out solid.
                var style = Convert.ToInt32(lineStyle) == (int)XlLineStyle.xlLineStyleNone ? ExcelBorderStyle.None
                    : (XlBorderWeight)Convert.ToInt32(weight) switch
                    {
                        XlBorderWeight.xlHairline => ExcelBorderStyle.Hair, XlBorderWeight.xlMedium => ExcelBorderStyle.Medium,
                        XlBorderWeight.xlThick => ExcelBorderStyle.Thick, _ => ExcelBorderStyle.Thin,
                    };
                var ws = range.Ws;
                int r1 = range.R1, c1 = range.C1, r2 = range.R2, c2 = range.C2;
                switch (index)
                {
                    case null: range.Area.Style.Border.Left.Style = range.Area.Style.Border.Right.Style = range.Area.Style.Border.Top.Style = range.Area.Style.Border.Bottom.Style = style; break;
                    case XlBordersIndex.xlEdgeLeft: ws.Cells[r1, c1, r2, c1].Style.Border.Left.Style = style; break;
                    case XlBordersIndex.xlEdgeRight: ws.Cells[r1, c2, r2, c2].Style.Border.Right.Style = style; break;
                    case XlBordersIndex.xlEdgeTop: ws.Cells[r1, c1, r1, c2].Style.Border.Top.Style = style; break;
                    case XlBordersIndex.xlEdgeBottom: ws.Cells[r2, c1, r2, c2].Style.Border.Bottom.Style = style; break;
                    case XlBordersIndex.xlInsideVertical: if (c2 > c1) ws.Cells[r1, c1, r2, c2 - 1].Style.Border.Right.Style = style; break;
                    case XlBordersIndex.xlInsideHorizontal: if (r2 > r1) ws.Cells[r1, c1, r2 - 1, c2].Style.Border.Bottom.Style = style; break;
                }
            }
        }
    }

    public class WindowClass : Window
    {
        readonly WorkbookClass book;
        bool frozen;
        internal WindowClass(WorkbookClass book) { this.book = book; }

        public int SplitRow { get; set; }
        public int SplitColumn { get; set; }
        // Excel's main window: a hidden form, so the dialogs an add-in shows over it have an owner.
        static System.Windows.Forms.Form hostWindow;
        public int Hwnd => (hostWindow ?? (hostWindow = new System.Windows.Forms.Form())).Handle.ToInt32();

        /// <summary>Freezes at the split if one is set, else above and left of the active cell.</summary>
        public bool FreezePanes
        {
            get => frozen;
            set
            {
                var sheet = book.ActiveSheet;
                frozen = value;
                if (!value) sheet.Ws.View.UnFreezePanes();
                else if (SplitRow > 0 || SplitColumn > 0) sheet.Ws.View.FreezePanes(SplitRow + 1, SplitColumn + 1);
                else sheet.Ws.View.FreezePanes(sheet.ActiveCell.R1, sheet.ActiveCell.C1);
            }
        }

        public bool Split
        {
            get => SplitRow > 0 || SplitColumn > 0;
            // Setting true does nothing here, unlike Excel, which splits the window.
            set { if (!value) SplitRow = SplitColumn = 0; }
        }

        public dynamic Activate() { book.Activate(); return true; }
    }
}
