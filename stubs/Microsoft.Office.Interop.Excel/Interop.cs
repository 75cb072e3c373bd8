// Stands in for the Excel interop types (Microsoft.Office.Interop.Excel) the add-ins call: members as called, VARIANT
// results as dynamic as the embedded interop types give them. ExcelStandIn.cs holds the in-memory Excel implementing them.
using System.Collections;

namespace Microsoft.Office.Interop.Excel
{
    public enum XlCalculation { xlCalculationAutomatic = -4105, xlCalculationManual = -4135, xlCalculationSemiautomatic = 2 }
    public enum XlCellType { xlCellTypeVisible = 12 }
    public enum XlLineStyle { xlLineStyleNone = -4142, xlContinuous = 1 }
    public enum XlBorderWeight { xlHairline = 1, xlThin = 2, xlMedium = -4138, xlThick = 4 }
    public enum XlBordersIndex { xlEdgeLeft = 7, xlEdgeTop = 8, xlEdgeBottom = 9, xlEdgeRight = 10, xlInsideVertical = 11, xlInsideHorizontal = 12 }
    public enum XlHAlign { xlHAlignCenter = -4108, xlHAlignLeft = -4131, xlHAlignRight = -4152, xlHAlignGeneral = 1 }
    public enum XlVAlign { xlVAlignCenter = -4108, xlVAlignTop = -4160, xlVAlignBottom = -4107 }
    public enum XlAutoFilterOperator { xlAnd = 1, xlOr = 2 }

    /// <summary>
    /// Unlike the interop Application and Workbook, which also inherit their event interfaces,
    /// these declare no events, so no application or workbook event can be hooked.
    /// </summary>
    public interface Application
    {
        Workbooks Workbooks { get; }
        Workbook ActiveWorkbook { get; }
        dynamic ActiveSheet { get; }
        Range ActiveCell { get; }
        dynamic Selection { get; }
        Window ActiveWindow { get; }
        Sheets Sheets { get; }
        XlCalculation Calculation { get; set; }
        bool ScreenUpdating { get; set; }
        bool DisplayAlerts { get; set; }
        bool Visible { get; set; }
        int Hwnd { get; }
        void Goto(object Reference = null, object Scroll = null);
        dynamic Run(object Macro);
    }

    public interface Workbooks : IEnumerable
    {
        int Count { get; }
        Workbook this[object Index] { get; }
        Workbook Add(object Template = null);
        Workbook Open(string Filename, object UpdateLinks = null, object ReadOnly = null);
    }

    public interface _Workbook
    {
        string Name { get; }
        string FullName { get; }
        Sheets Worksheets { get; }
        Sheets Sheets { get; }
        void Activate();
        void Save();
        void SaveAs(object Filename);
        void Close(object SaveChanges = null, object Filename = null, object RouteWorkbook = null);
    }

    public interface Workbook : _Workbook { }

    public interface Sheets : IEnumerable
    {
        int Count { get; }
        dynamic this[object Index] { get; }
        dynamic Add(object Before = null, object After = null, object Count = null, object Type = null);
    }

    public interface Worksheet
    {
        string Name { get; set; }
        Range Cells { get; }
        Range Columns { get; }
        Range Rows { get; }
        Range UsedRange { get; }
        /// <summary>Interop's indexed property Range[Cell1, Cell2], as an indexer object.</summary>
        RangeAccessor Range { get; }
        void Activate();
        void Delete();
        void Copy(object Before = null, object After = null);
    }

    public interface RangeAccessor
    {
        Range this[object Cell1, object Cell2 = null] { get; }
    }

    public interface Range : IEnumerable
    {
        dynamic this[object RowIndex, object ColumnIndex = null] { get; }
        dynamic Value { get; set; }
        dynamic Value2 { get; set; }
        dynamic Text { get; }
        int Row { get; }
        int Column { get; }
        int Count { get; }
        Range Columns { get; }
        Range Rows { get; }
        Range EntireRow { get; }
        Range EntireColumn { get; }
        dynamic ColumnWidth { get; set; }
        dynamic RowHeight { get; set; }
        dynamic Hidden { get; set; }
        dynamic NumberFormat { get; set; }
        dynamic HorizontalAlignment { get; set; }
        dynamic VerticalAlignment { get; set; }
        dynamic WrapText { get; set; }
        Font Font { get; }
        Interior Interior { get; }
        Borders Borders { get; }
        dynamic Merge(object Across = null);
        Comment AddComment(object Text = null);
        dynamic Select();
        dynamic Activate();
        dynamic AutoFit();
        dynamic AutoFilter(object Field = null, object Criteria1 = null, XlAutoFilterOperator Operator = XlAutoFilterOperator.xlAnd, object Criteria2 = null, object VisibleDropDown = null);
        Range SpecialCells(XlCellType Type, object Value = null);
    }

    public interface Font { dynamic Bold { get; set; } }
    public interface Interior { dynamic Color { get; set; } }
    public interface Comment { string Text(object Text = null, object Start = null, object Overwrite = null); }

    public interface Border
    {
        dynamic LineStyle { get; set; }
        dynamic Weight { get; set; }
        dynamic ColorIndex { get; set; }
        dynamic TintAndShade { get; set; }
    }

    public interface Borders : Border
    {
        Border this[XlBordersIndex Index] { get; }
    }

    public interface Window
    {
        bool FreezePanes { get; set; }
        int SplitRow { get; set; }
        int SplitColumn { get; set; }
        bool Split { get; set; }
        int Hwnd { get; }
        dynamic Activate();
    }
}
