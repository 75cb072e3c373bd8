using OfficeOpenXml;
using OfficeOpenXml.Drawing.Chart;

namespace TalteRo.RiskAssessments
{
    public partial class KeyEventSRAResult
    {
        /// <summary>
        /// Columns of the % probability of each SRA date with the cumulative probability as a line
        /// on a second axis, placed to the right of the table.
        /// </summary>
        private void AddProbabilityChart(ExcelWorksheet ws, int firstDataRow, int lastDataRow, int iterations)
        {
            var chart = (ExcelBarChart)ws.Drawings.AddChart("SRA Probability", eChartType.ColumnClustered);
            chart.Title.Text = $"{KeyEvent.Name} - SRA Finish Dates ({iterations} iterations)";
            chart.SetPosition(firstDataRow - 2, 0, 6, 0);
            chart.SetSize(800, 400);
            var dates = ws.Cells[firstDataRow, 1, lastDataRow, 1];
            chart.Series.Add(ws.Cells[firstDataRow, 3, lastDataRow, 3], dates).Header = "% Probability";
            var line = (ExcelLineChart)chart.PlotArea.ChartTypes.Add(eChartType.Line);
            line.UseSecondaryAxis = true;
            line.Series.Add(ws.Cells[firstDataRow, 4, lastDataRow, 4], dates).Header = "% Cumulative Probability";
            chart.Legend.Position = eLegendPosition.Bottom;
        }
    }
}
