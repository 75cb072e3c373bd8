Imports System.Windows.Forms
Imports Xunit

''' <summary>Job 22: dates on the selected shapes through the ribbon's (WinForms) dates form; a dependency link.</summary>
Public Class DatesAndLinksTests

    <Fact>
    Public Sub AddsTheStartDateLeftAndFinishDateRightOfTheSelectedTask()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        AddIn.SelectTasks(slide, "Backend")
        Using form As New MileVo.frmAddOrRemoveDates
            form.Show()
            CType(form.Controls.Find("chkStartDateLeft", True)(0), CheckBox).Checked = True
            CType(form.Controls.Find("chkFinishDateRight", True)(0), CheckBox).Checked = True
            CType(form.Controls.Find("btnAddDates", True)(0), Button).PerformClick()
        End Using

        Dim shape = AddIn.Named(slide, "(17/1) Backend (30/1)")
        Assert.Contains("Display Dates:Start Date Left;Finish Date Right", shape.Name)
        Assert.Equal(1, AddIn.TaskShapes(slide).Where(Function(s) s.TextFrame.TextRange.Text.Contains("Backend")).Count)
    End Sub

    <Fact>
    Public Sub LinksTheFinishOfOneTaskToTheStartOfItsSuccessor()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        Dim from = AddIn.Named(slide, "Requirements"), [to] = AddIn.Named(slide, "Architecture")
        MileVo.Dependencies.CreateDependencyLink(from, [to], "Finish-to-Start", RGB(255, 0, 0), 2)

        Dim link = slide.Shapes.Cast(Of Microsoft.Office.Interop.PowerPoint.Shape).Single(Function(s) s.Name.Contains(",Dependency Link,"))
        Assert.Same(from, link.ConnectorFormat.BeginConnectedShape)
        Assert.Same([to], link.ConnectorFormat.EndConnectedShape)
        Assert.Equal(from.Left + from.Width, link.Left, 1)
        Assert.Equal([to].Left, link.Left + link.Width, 1)
        Assert.Equal(RGB(255, 0, 0), link.Line.ForeColor.RGB)
        Assert.Equal("Finish-to-Start", MileVo.Dependencies.GetDependencyLinkType(link))
    End Sub

End Class
