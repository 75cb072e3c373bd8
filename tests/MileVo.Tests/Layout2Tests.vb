Imports System.Windows.Forms
Imports Xunit

''' <summary>Job 21: even vertical spacing, unalign, sort by start, bump and move shape or text, font or shape size, text alignment.</summary>
Public Class Layout2Tests

    <Fact>
    Public Sub SpacesEveryRowEvenlyDownToTheEndOfTheGrid()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        AddIn.Named(slide, "Frontend").Top = 320
        AddIn.Named(slide, "Release").Top = 500
        ' Rows keep their top-to-bottom order and are spread from the timescale down to the grid's
        ' end.
        MileVo.Task.EvenVertialSpacingToTheEndOfTimelineGrid(slide.Presentation, slide.SlideID)

        ' 12 rows of 10.8 between the timescale (72) and the grid's end (504): (432 - (36 - 10.8) / 2) / 12 = 34.95 apart.
        Dim tops = AddIn.TaskShapes(slide).Select(Function(s) s.Top).OrderBy(Function(t) t).ToList()
        ' The first top is 72 + 34.95 - 10.8 = 96.15, so the bottom of row i sits at 72 + (i + 1)
        ' × 34.95. The precision 0.01 compares to two decimals.
        Assert.All(Enumerable.Range(0, 12), Sub(i) Assert.Equal(96.15 + i * 34.95, tops(i), 0.01))
        ' Frontend, moved to 320, ends on the eighth row, 96.15 + 7 × 34.95 = 340.8. Its new top
        ' decided its place in the order.
        Assert.Equal(340.8, AddIn.Named(slide, "Frontend").Top, 1)
    End Sub

    <Fact>
    Public Sub LeavesAFrozenTaskOfAPlaneWhereItIsWhenSpacing()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        AddIn.SelectTasks(slide, "Test")
        ' Freezing may raise a modal window; Answering closes any such window with OK so the call
        ' returns.
        Modals.Answering(Sub() MileVo.Task.SetSelectedShapesFrozenState(True))
        AddIn.SelectTasks(slide, "Backend", "Test")
        ' The plane now holds a frozen and an unfrozen task, and spacing must treat the two
        ' differently.
        Call New MileVo.TaskShapePlane(MileVo.Task.GetOnlySelectedMainTaskShapeRange()).CreatePlane()
        Dim frozenTop = AddIn.Named(slide, "Test").Top
        MileVo.Task.EvenVertialSpacingToTheEndOfTimelineGrid(slide.Presentation, slide.SlideID)

        ' The frozen task keeps its exact top even though its plane partner is moved.
        Assert.Equal(frozenTop, AddIn.Named(slide, "Test").Top)
        Assert.NotEqual(frozenTop, AddIn.Named(slide, "Backend").Top)
    End Sub

    <Fact>
    Public Sub UnalignsTheSelectedTaskFromItsPlane()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        AddIn.SelectTasks(slide, "Backend", "Test")
        Call New MileVo.TaskShapePlane(MileVo.Task.GetOnlySelectedMainTaskShapeRange()).CreatePlane()
        AddIn.SelectTasks(slide, "Backend")
        ' Removal ends with a message box reading Done, which Answering closes and returns.
        Assert.Equal("Done", Modals.Answering(AddressOf MileVo.TaskShapePlane.RemoveSelectedShapesFromPlanes))

        ' -1 marks a shape in no plane. Test keeps plane number 1 even though it is now alone in
        ' it.
        Assert.Equal(-1, MileVo.Task.GetShapePlaneNumber(AddIn.Named(slide, "Backend")))
        Assert.Equal(1, MileVo.Task.GetShapePlaneNumber(AddIn.Named(slide, "Test")))
    End Sub

    <Fact>
    Public Sub SortsTheTaskRowsByStartDate()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        ' False sorts by start date, and LayoutTests passes True to sort by finish.
        MileVo.Task.OrderShapePlanesby(slide.Presentation, slide.SlideID, False)

        Dim rows = AddIn.TaskShapes(slide).OrderBy(Function(s) s.Top).ToList()
        ' Going down the rows, the left edges (start dates) must never decrease.
        Assert.Equal(rows.Select(Function(s) s.Left).OrderBy(Function(l) l).ToList(), rows.Select(Function(s) s.Left).ToList())
        ' Design and Requirements both start on Jan 6, so this line also fixes how that tie is
        ' ordered.
        Assert.Equal({"Design", "Requirements", "Project Start", "Architecture"}, rows.Take(4).Select(Function(s) s.TextFrame.TextRange.Text).ToArray())
    End Sub

    <Fact>
    Public Sub BumpsTheSelectedShapesTextByItsMargins()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        Dim backend = AddIn.Named(slide, "Backend"), left = backend.Left
        AddIn.SelectTasks(slide, "Backend")
        ' True moves the text inside the shape by changing margins. Normal to the left sets
        ' MarginRight to 7.2, and Fine upward sets MarginBottom to 3.6.
        MileVo.TextTools.Bump("left", True, "Normal")
        MileVo.TextTools.Bump("up", True, "Fine")

        Assert.Equal(7.2, backend.TextFrame.MarginRight, 2)
        Assert.Equal(3.6, backend.TextFrame.MarginBottom, 2)
        ' Bumping the text leaves the shape where it was.
        Assert.Equal(left, backend.Left)
    End Sub

    <Fact>
    Public Sub MovesTheSelectedShapeItselfWhenMoveShapeIsChosen()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        Dim backend = AddIn.Named(slide, "Backend"), textLeft = backend.TextFrame.MarginLeft
        AddIn.SelectTasks(slide, "Backend")
        ' False moves the shape itself. Coarse to the right adds 3.6 to Left (283), and So Fine
        ' down adds 0.45 to Top (305.85), while the margins stay as they were.
        MileVo.TextTools.Bump("right", False, "Coarse")
        MileVo.TextTools.Bump("down", False, "So Fine")

        Assert.Equal(283 + 3.6, backend.Left, 2)
        Assert.Equal(305.85 + 0.45, backend.Top, 2)
        Assert.Equal(textLeft, backend.TextFrame.MarginLeft)
        Assert.Equal(0, backend.TextFrame.MarginTop)
    End Sub

    <Fact>
    Public Sub GrowsTheFontOrTheShapeOfTheSelectedShapes()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        Dim backend = AddIn.Named(slide, "Backend"), review = AddIn.Named(slide, "Design Review")
        ' The font grows to 12.5 and a height step makes 11.8. Backend keeps its width of 184, but
        ' Design Review's width follows its height to 11.8.
        MileVo.TextTools.IncreaseFontSize(backend)
        MileVo.ShapeUtilities.ChangeShapeHeight(backend, 1)
        MileVo.ShapeUtilities.ChangeShapeHeight(review, 1)

        Assert.Equal(12.5, backend.TextFrame.TextRange.Font.Size)
        Assert.Equal(11.8, backend.Height, 2)
        Assert.Equal(184, backend.Width, 2)
        Assert.Equal(11.8, review.Height, 2)
        Assert.Equal(11.8, review.Width, 2)
    End Sub

    <Fact>
    Public Sub PutsTheSelectedShapesTextLeftOfIt()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        Dim backend = AddIn.Named(slide, "Backend")
        AddIn.SelectTasks(slide, "Backend")
        ' Left alignment puts the text outside the shape. The right margin becomes the shape's
        ' width plus 7.2 (184 + 7.2), and the text is right-aligned and unwrapped, so it ends 7.2
        ' left of the shape's left edge.
        MileVo.TextTools.SetTextAlignment("left")

        Assert.Equal(184 + 7.2, backend.TextFrame.MarginRight, 2)
        Assert.Equal(Microsoft.Office.Interop.PowerPoint.PpParagraphAlignment.ppAlignRight, backend.TextFrame.TextRange.ParagraphFormat.Alignment)
        Assert.Equal(Microsoft.Office.Core.MsoTriState.msoFalse, backend.TextFrame.WordWrap)
        Assert.Equal("Left", MileVo.TextTools.GetShapeTextAlignment(backend))
    End Sub

End Class

''' <summary>Answers the add-in's modal windows as a user would.</summary>
Friend Module Modals

    ''' <summary>Runs the action while every modal window is handed to answer (else closed with OK); returns the message texts shown.</summary>
    Public Function Answering(action As Action, Optional answer As Action(Of Form) = Nothing) As String
        ' Holds one entry per modal window closed, in the order the windows appeared.
        Dim shown As New List(Of String)
        ' A WinForms timer ticks only while messages are pumped, which a modal window's own loop
        ' does. So the handler runs while the action waits on a dialog, and Using stops the timer
        ' afterwards.
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       ' The open forms are copied with ToList because closing a
                                       ' form changes Application.OpenForms during the loop.
                                       For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList()
                                           ' The message text sits in a private field; forms
                                           ' without that field add an empty string through ?. and
                                           ' CStr.
                                           shown.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f)))
                                           ' Setting DialogResult on a modal form ends its modal
                                           ' loop, which lets the action go on.
                                           If answer Is Nothing Then f.DialogResult = DialogResult.OK Else answer(f)
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        ' The texts are joined with line feeds, so a single message box gives its text alone.
        Return String.Join(vbLf, shown)
    End Function

End Module
