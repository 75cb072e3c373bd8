Imports Xunit
Imports MSP = Microsoft.Office.Interop.MSProject

''' <summary>Job 25: filter project, the ribbon button's handler.</summary>
Public Class FilterProjectTests

    <Fact>
    Public Sub FiltersMSProjectToTheUniqueIDsOfTheTasksOnTheSlide()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        ' Backend's shape is removed, so its project task must drop out of the filter. The last
        ' assertion checks for Unique ID 7, the ID the converter tests also tie to Backend.
        AddIn.Named(slide, "Backend").Delete()
        Try
            AddIn.WithMSProject(Sub() MileVo.MSPUtilities.FilterProjectForItemsOnSlide(slide.Presentation, slide.SlideID))

            ' Element 2 of the recorded filter holds the Unique IDs joined by tabs. Both lists are
            ' sorted because the order of the IDs is not part of the result.
            Dim filter = CType(MSP.ApplicationClass.State("AutoFilter:UniqueID"), Object())
            Dim shown = AddIn.TaskShapes(slide).Select(Function(s) s.TextFrame.TextRange.Text).ToList()
            Dim expected = AddIn.Project.ActiveProject.Tasks.Cast(Of Object).Where(Function(t) shown.Contains(t.Name)).Select(Function(t) CStr(t.UniqueID))
            Assert.Equal(expected.OrderBy(Function(u) u), CStr(filter(2)).Split(ControlChars.Tab).OrderBy(Function(u) u))
            Assert.DoesNotContain("7", CStr(filter(2)).Split(ControlChars.Tab))
        Finally
            ' Clearing the filter in Finally keeps the shared Project showing every task for later
            ' tests, even when an assertion fails.
            AddIn.Project.FilterClear()
        End Try
    End Sub

End Class
