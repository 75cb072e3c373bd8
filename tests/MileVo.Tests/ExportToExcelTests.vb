Imports Xunit
Imports Excel = Microsoft.Office.Interop.Excel

Public Class ExportToExcelTests

    ''' <summary>Job 25 from just behind the licence check of the ribbon's export button: a new visible workbook, one row per task of the slide.</summary>
    <Fact>
    Public Sub ExportsOneRowPerTaskOfTheSlideToANewWorkbook()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        Dim before = Excel.ApplicationClass.Running.Length
        MileVo.ExcelExporter.ExportTaskShapesToExcel(slide.Presentation, slide.SlideID)

        Dim xl = Excel.ApplicationClass.Running.Skip(before).Single()
        Assert.True(xl.Visible)
        Dim sheet = xl.ActiveSheet
        Dim row = Function(r As Integer) $"{sheet.Cells(r, 2).Value}|{sheet.Cells(r, 4).Value}|{sheet.Cells(r, 5).Value}"
        Dim tasks = AddIn.Project.ActiveSelection.Tasks.Cast(Of Object).ToList()
        Assert.Equal(tasks.Select(Function(t) $"{t.Name}|{t.Start}|{t.Finish}").Append("||"), Enumerable.Range(2, tasks.Count + 1).Select(row))
    End Sub

End Class
