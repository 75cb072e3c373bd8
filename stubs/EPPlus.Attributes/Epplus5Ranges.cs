// Stands in for EPPlus 5+ row/column/border members the code calls on the served EPPlus 4.5.3.3:
// ExcelWorksheet.Rows[r] / Columns[c], ExcelRange.EntireRow, and Border.BorderAround with its third argument.
using System.Drawing;
using OfficeOpenXml.Style;

namespace OfficeOpenXml
{
    public sealed class WorksheetRows
    {
        readonly ExcelWorksheet _ws;
        internal WorksheetRows(ExcelWorksheet ws) { _ws = ws; }
        public ExcelRow this[int row] => _ws.Row(row);
    }

    public sealed class WorksheetColumns
    {
        readonly ExcelWorksheet _ws;
        internal WorksheetColumns(ExcelWorksheet ws) { _ws = ws; }
        public ExcelColumn this[int column] => _ws.Column(column);
        public int EndColumn => _ws.Dimension?.End.Column ?? 1;
    }

    /// <summary>The whole rows a range spans; a height set applies to each of them.</summary>
    public sealed class ExcelRangeRows
    {
        readonly ExcelRangeBase _range;
        internal ExcelRangeRows(ExcelRangeBase range) { _range = range; }
        public double Height
        {
            get => _range.Worksheet.Row(_range.Start.Row).Height;
            set { for (int r = _range.Start.Row; r <= _range.End.Row; r++) _range.Worksheet.Row(r).Height = value; }
        }
    }

    public static class Epplus5Ranges
    {
        extension(ExcelWorksheet ws)
        {
            public WorksheetRows Rows => new WorksheetRows(ws);
            public WorksheetColumns Columns => new WorksheetColumns(ws);
        }

        extension(ExcelRangeBase range)
        {
            public ExcelRangeRows EntireRow => new ExcelRangeRows(range);
        }

        extension(Border border)
        {
            /// <summary>The outline of the range in that style and colour; the third argument changes nothing here.</summary>
            public void BorderAround(ExcelBorderStyle style, Color color, bool _) => border.BorderAround(style, color);
        }
    }
}
