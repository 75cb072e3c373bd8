' Builds and manages dependency link shapes between project task shapes on the active PowerPoint
' slide, using successor data read from a Microsoft Project file. On load and whenever the slide
' selection changes, the list view is filled from link shapes already on the slide. Find Links
' adds rows for each predecessor–successor pair whose two task shapes are both on the slide. Each
' row's predecessor and successor shape IDs are kept in two arrays at the same index as the row.
' Make Links and Delete Links read those arrays for the selected rows, so every path that adds a
' row must grow both arrays in step.
Imports CyraVik.Common.Framework
Imports CyraVik.Common.Application
Imports CyraVik.WPF
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Public Class frmDependencyLinks

    ''' <summary>
    ''' Shape ID of the predecessor task shape for each list row. Element i belongs to
    ''' lsvDependencies.Items(i), and _toShpIDs holds the successor shape ID at the same index.
    ''' </summary>
    Private _fromShpIds() As Integer
    Private _toShpIDs() As Integer

    ''' <summary>
    ''' Declared WithEvents so the slide selection handler below receives PowerPoint events; it
    ''' stays Nothing, and no event is handled, until the form's Load assigns it.
    ''' </summary>
    Private WithEvents _pptApp As PowerPoint.Application

    Private Sub btnFindLinks_Click(sender As Object, e As EventArgs) Handles btnFindLinks.Click

        ' Only the second population routine is called here, and it appends rows after whatever
        ' the list already shows.
        PopulateLsvDepedencies2()

    End Sub

    ''' <summary>
    ''' Pairs each task shape with every other task shape on the slide whose single reference UID
    ''' appears in the first shape's successor list, writing one row per match. The list is cleared
    ''' first, unlike in the second routine.
    ''' </summary>
    Private Sub PopulateLsvDependencies()

        Dim taskShapes() As PowerPoint.Shape
        Dim taskShapeIDs() As Integer
        Dim taskDependencies As String
        Dim depUIDs() As String
        Dim projInfo As NetOffice.MSProjectApi.Project
        Dim tempTask As NetOffice.MSProjectApi.Task
        Dim successorTask As NetOffice.MSProjectApi.Task
        Dim tempTaskDependencyUID As Integer

        taskShapes = GetOneToOneUIDLinkedTaskShapes(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID())

        'get project information
        projInfo = MSPUtilities.SetProjectObject(cboMSPFilePath.Text)

        'clear the listview box
        lsvDependencies.Items.Clear()

        If projInfo IsNot Nothing And taskShapes IsNot Nothing Then

            'put taskshapes in order of when they start in project
            taskShapes = ArrayUtilities.OrderTaskShapeArrayByStartDate(taskShapes)

            ' Shapes are visited in project start order, so rows come out grouped by predecessor
            ' in that order.
            For taskIndex As Integer = 0 To UBound(taskShapes)

                'get a task shape's msp reference (whatever its uid)
                taskShapeIDs = GetTaskShapeMSPReferenceUIDs(taskShapes(taskIndex))

                'verify those UIDs actually exist in the file
                taskShapeIDs = MSPUtilities.GetValidUniqueIDs(projInfo, taskShapeIDs)

                'assuming it does exist, return those tasks
                If taskShapeIDs IsNot Nothing And taskShapeIDs.Length > 0 Then

                    ' When several reference UIDs are valid, only the first is used as the
                    ' predecessor task.
                    tempTask = projInfo.Tasks.UniqueID(taskShapeIDs(0))
                    taskDependencies = tempTask.UniqueIDSuccessors

                    'if this task has dependencies (succesors)
                    If taskDependencies <> "" Then

                        'split up dependencies into their own array
                        depUIDs = Split(taskDependencies, ",")

                        ' The inner loop walks all task shapes again and skips the current one, so
                        ' a task is never paired with its own shape.
                        For dependencyIndex As Integer = 0 To UBound(taskShapes)

                            If dependencyIndex <> taskIndex Then

                                taskShapeIDs = GetTaskShapeMSPReferenceUIDs(taskShapes(dependencyIndex))

                                ' Here the raw reference UIDs are checked rather than the ones
                                ' validated against the project, so the successor shape must carry
                                ' exactly one reference.
                                If taskShapeIDs.Length = 1 Then

                                    'get successor tasks
                                    successorTask = projInfo.Tasks.UniqueID(taskShapeIDs(0))

                                    'get the task shape's uid
                                    For i As Integer = 0 To UBound(depUIDs)

                                        ' A successor entry may carry a type and lag, for example
                                        ' "12FS+2d"; only its leading digits, 12, are compared
                                        ' with the shape's UID.
                                        tempTaskDependencyUID = GetDependencyUID(depUIDs(i))

                                        If tempTaskDependencyUID = taskShapeIDs(0) Then
                                            'add dependency to the lsv
                                            lsvDependencies.Items.Add(tempTask.Name)

                                            ' Growing both arrays to the new item count keeps
                                            ' index i of each array matched to list row i.
                                            ReDim Preserve _fromShpIds(lsvDependencies.Items.Count - 1)
                                            _fromShpIds(lsvDependencies.Items.Count - 1) = GetTaskShapeID(taskShapes(taskIndex))

                                            lsvDependencies.Items(lsvDependencies.Items.Count - 1).SubItems.Add(successorTask.Name)

                                            ReDim Preserve _toShpIDs(lsvDependencies.Items.Count - 1)
                                            _toShpIDs(lsvDependencies.Items.Count - 1) = GetTaskShapeID(taskShapes(dependencyIndex))

                                            lsvDependencies.Items(lsvDependencies.Items.Count - 1).SubItems.Add(GetDependencyType(depUIDs(i)))
                                        End If

                                    Next
                                End If
                            End If
                        Next

                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' For each task shape with exactly one valid project UID, reads the task's successors and adds
    ''' a row for every successor whose task shape is also on the slide, showing predecessor name,
    ''' successor name and dependency type. Rows are appended without clearing the list, so links
    ''' already shown stay in place and the arrays grow from their current length. A message box
    ''' reports at the end whether any pair was added.
    ''' </summary>
    Private Sub PopulateLsvDepedencies2()

        Dim taskShapes As PowerPoint.Shape()

        Dim projInfo As NetOffice.MSProjectApi.Project

        ' Stays True unless at least one row is added, and chooses which message is shown at the
        ' end.
        Dim noLinksFound As Boolean = True

        '           GENERATE LIST OF TASK SHAPES BASED ON CHOSEN PROJECT         '
        taskShapes = GetOneToOneUIDLinkedTaskShapes(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID())
        ' Both the shapes and the project connection must exist before mapping; an empty shape
        ' array also skips the loop.
        projInfo = MSPUtilities.SetProjectObject(cboMSPFilePath.Text)

        '           MAP TASK DEPENDENCIES AND DISPLAY ON FORM                    '
        'Verify there are task shapes on this slide and that we have a connection to MS Project
        If taskShapes IsNot Nothing AndAlso taskShapes.Any And projInfo IsNot Nothing Then

            ' Sorting by start date orders the rows by when each predecessor starts.
            taskShapes = ArrayUtilities.OrderTaskShapeArrayByStartDate(taskShapes)

            'Loop through every applicable shape
            For Each shp As PowerPoint.Shape In taskShapes

                'determine the UID of the corresponding project task based on shape
                Dim uid As Integer = GetTaskShapeUID(shp, projInfo)

                'Verify uuid was returned successfully
                If Not uid = -1 Then

                    Dim projTask As NetOffice.MSProjectApi.Task
                    Dim projSuccTasks As String()

                    projTask = projInfo.Tasks.UniqueID(uid)

                    'If there isn't any successors then don't check for it.

                    If Not String.IsNullOrWhiteSpace(projTask.UniqueIDSuccessors) Then

                        ' UniqueIDSuccessors is a comma-separated string such as "12,15SS+1d",
                        ' which gives the entries "12" and "15SS+1d".
                        projSuccTasks = projTask.UniqueIDSuccessors.Split(","c)

                        'Loop through formatted successor tasks
                        For Each succ As String In projSuccTasks

                            ' For the entry "15SS+1d" this gives 15.
                            Dim succUid As Integer = GetDependencyUID(succ)


                            ' Every successor entry re-resolves the UID of every task shape
                            ' against the project, so the work grows with shapes times successors
                            ' times shapes. Several shapes linked to the same task each get their
                            ' own row.
                            Dim succShapes As PowerPoint.Shape() = taskShapes.Where(Function(ts) GetTaskShapeUID(ts, projInfo) = succUid).ToArray

                            'If there is a successor task shape found for the current projTask
                            If succShapes.Any Then

                                For Each succShp As PowerPoint.Shape In succShapes

                                    Dim succTask As NetOffice.MSProjectApi.Task
                                    succTask = projInfo.Tasks.UniqueID(succUid)

                                    'add dependency to the lsv
                                    lsvDependencies.Items.Add(projTask.Name)

                                    ReDim Preserve _fromShpIds(lsvDependencies.Items.Count - 1)
                                    _fromShpIds(lsvDependencies.Items.Count - 1) = GetTaskShapeID(shp)

                                    lsvDependencies.Items(lsvDependencies.Items.Count - 1).SubItems.Add(succTask.Name)

                                    ReDim Preserve _toShpIDs(lsvDependencies.Items.Count - 1)
                                    _toShpIDs(lsvDependencies.Items.Count - 1) = GetTaskShapeID(succShp)

                                    ' The type text comes from the raw entry, so "15SS+1d" shows
                                    ' "Start-to-start". This column is read back later when links
                                    ' are drawn.
                                    lsvDependencies.Items(lsvDependencies.Items.Count - 1).SubItems.Add(GetDependencyType(succ))

                                    noLinksFound = False
                                Next
                            End If
                        Next
                    End If
                End If
            Next
        End If

        '           NOTIFY USER IF NO DEPENDENCIES WERE FOUND                       '
        If noLinksFound Then : MessageBox.Show("No dependency relationships could be found between the shapes on this page.",
                                                          "BRASATEC Presentation Professional", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else : MessageBox.Show("Done finding links between shapes.",
                              "BRASATEC Presentation Professional", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Gets the UID associated with a task Shape
    ''' </summary>
    Private Function GetTaskShapeUID(ByVal shp As PowerPoint.Shape, ByVal prj As NetOffice.MSProjectApi.Project) As Integer

        'Verify necessary items are populated
        If shp IsNot Nothing And prj IsNot Nothing Then

            Dim shpUIDs As Integer()

            shpUIDs = GetTaskShapeMSPReferenceUIDs(shp)

            'Verify reference UIDs were returned
            If shpUIDs IsNot Nothing Then

                ' Only reference UIDs that exist in the given project survive. A shape pointing at
                ' two valid tasks, or at none, yields -1, so only one-to-one links take part in
                ' mapping.
                shpUIDs = MSPUtilities.GetValidUniqueIDs(prj, shpUIDs)

                'Verify uids were returned AND there was only a single UID returned
                If shpUIDs IsNot Nothing And shpUIDs.Length > 0 AndAlso shpUIDs.Length = 1 Then

                    ' With exactly one element left, this is that UID.
                    Return shpUIDs.FirstOrDefault

                End If
            End If
        End If

        'If shape could not be found, return -1
        Return -1

    End Function

    ''' <summary>
    ''' Gets the UID from the dependency string.
    ''' </summary>
    ''' <returns>Returns the UID as an integer.</returns>
    ''' <remarks></remarks>
    Private Function GetDependencyUID(ByVal dependency As String) As Integer

        'Filter String for only first integers
        Dim uid As String = ""

        ' Collects digits from the start and stops at the first non-digit, so "15SS+1d" gives
        ' "15".
        For x As Integer = 0 To dependency.Length - 1

            If Not IsNumeric(dependency(x)) Then

                Exit For   'End loop when first non integer character is found

            Else
                uid = uid & dependency(x)
            End If
        Next

        'Attempt to convert the UID string to integer
        Try
            ' An entry with no leading digits leaves uid empty, the conversion throws, and -1 is
            ' returned instead.
            Return CType(uid, Integer)
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Gathers every non-digit character of a successor entry and maps it to a readable dependency
    ''' type; "15SS+1d" gives "SS+d" and therefore "Start-to-start".
    ''' </summary>
    Private Function GetDependencyType(ByVal dependency As String) As String
        Dim returnType As String = ""

        For i As Integer = 0 To dependency.Length - 1
            If Not IsNumeric(dependency.Chars(i)) Then
                returnType &= dependency.Chars(i)
            End If
        Next

        ' Cases are tested in order and the first true one wins. An entry with only digits, such
        ' as "12", has no type letters and counts as Finish-to-start. A remainder that matches
        ' none of the four, such as the "+d" left from "12+2d", is returned unchanged.
        Select Case True
            Case returnType.ToLower.Contains("fs"), returnType = ""
                returnType = "Finish-to-start"
            Case returnType.ToLower.Contains("ss")
                returnType = "Start-to-start"
            Case returnType.ToLower.Contains("sf")
                returnType = "Start-to-finish"
            Case returnType.ToLower.Contains("ff")
                returnType = "Finish-to-finish"
        End Select

        Return returnType
    End Function

    Private Sub frmDependencyLinks_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        _pptApp = Globals.PresentationPro.PPTApp

        Dim g As Graphics = Me.CreateGraphics
        ' Scale factor relative to the 96 DPI baseline, so 144 DPI gives 1.5. It is stored
        ' globally and must be set before the column widths below are multiplied by it.
        Globals.PresentationPro.ScalePct = g.DpiX / 96
        g.Dispose()

        WPFHelper.LoadColorPicker(cpLinkColor)

        For x As Integer = 0 To lsvDependencies.Columns.Count - 1
            ' At a factor of 1.5, a 100-pixel column becomes 150.
            lsvDependencies.Columns(x).Width = CInt(lsvDependencies.Columns(x).Width * Globals.PresentationPro.ScalePct)
        Next

        If MSPUtilities.ProjectIsOpen() Then

            'Return active mpp file name in combo box
            ComboBoxPopulator.PopulateOpenMSProjectFileNames(cboMSPFilePath)
            ' The combo lists open project files and shows the active one, whose text Find Links
            ' later passes to the project lookup.
            cboMSPFilePath.Text = MSPUtilities.GetActiveProjectFileName()
        Else : cboMSPFilePath.Text = "Please browse for a Project file..."
        End If

        lsvDependencies.Items.Clear()

        ' Shows links already drawn on the slide, so the user can select and delete them without
        ' running Find Links.
        PopulateExistingLinks()
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click

        Dim strMspPath As String = MSPUtilities.BrowseForProjectFile()

        ' An empty result from the browse dialog is not added to the list, but it still replaces
        ' the combo text.
        If strMspPath <> "" And Not cboMSPFilePath.Items.Contains(strMspPath) Then
            cboMSPFilePath.Items.Add(strMspPath)
        End If

        cboMSPFilePath.Text = strMspPath

    End Sub

    ''' <summary>
    ''' Keeps only main task shapes that carry exactly one project reference UID, growing the result
    ''' one element at a time. It returns Nothing, not an empty array, when none qualify, and the
    ''' callers test for that.
    ''' </summary>
    Private Function GetOneToOneUIDLinkedTaskShapes(ByVal pres As PowerPoint.Presentation, ByVal slideID As Integer) As PowerPoint.Shape()

        Dim taskShapes() As PowerPoint.Shape = Nothing

        Dim uids() As Integer
        Dim tskIndex As Integer = 0

        Dim mainTaskShapes As PowerPoint.Shape() = GetOnlyMainTaskShapeArray(pres, slideID)

        If mainTaskShapes IsNot Nothing Then

            For i As Integer = 0 To UBound(mainTaskShapes)

                uids = GetTaskShapeMSPReferenceUIDs(mainTaskShapes(i))

                If uids IsNot Nothing AndAlso uids.Length = 1 Then

                    'resize task shape array
                    ReDim Preserve taskShapes(tskIndex)

                    'add task shape to array
                    taskShapes(tskIndex) = mainTaskShapes(i)

                    'increase index
                    tskIndex += 1

                End If

            Next

        End If

        Return taskShapes

    End Function

    Private Sub btnMakeLinks_Click(sender As Object, e As EventArgs) Handles btnMakeLinks.Click

        Dim pres As PowerPoint.Presentation = PPTUtilities.GetActivePpt()
        Dim slideID As Integer = PPTUtilities.GetActiveSlideID()

        ' Groups the link creation into a single PowerPoint undo step.
        Globals.PresentationPro.PPTApp.StartNewUndoEntry()

        CleanTaskShapes(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID())

        For i As Integer = 0 To lsvDependencies.Items.Count - 1

            If lsvDependencies.Items(i).Selected = True Then
                ' Row index i selects the matching shape IDs from both arrays. SubItems(2) is the
                ' dependency type text written by either population routine, and the color and
                ' line width come from the form's controls.
                Dependencies.CreateDependencyLink(GetTaskShapeByID(pres, slideID, _fromShpIds(i)), GetTaskShapeByID(pres, slideID, _toShpIDs(i)), lsvDependencies.Items(i).SubItems(2).Text, cpLinkColor.CurrentColor.RGB, CDbl(numLinkLineWidth.Value))
            End If
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds the list from link shapes already on the active slide. It reads each link's from
    ''' and to shape IDs and its type from the link shape, and shows the linked task shapes' texts.
    ''' The arrays are resized to each new row count, so they stay aligned with the rows.
    ''' </summary>
    Private Sub PopulateExistingLinks()

        Dim shp As PowerPoint.Shape

        Dim pres As PowerPoint.Presentation = PPTUtilities.GetActivePpt()
        Dim slideID As Integer = PPTUtilities.GetActiveSlideID()

        Dim fromLinkID As Integer
        Dim toLinkID As Integer

        lsvDependencies.Items.Clear()

        For Each shp In pres.Slides.FindBySlideID(slideID).Shapes
            ' Only shapes whose names contain "brasatec task shape", in any case, and whose task
            ' type is "dependency link" are listed.
            If shp.Name.ToLower.Contains("brasatec task shape") Then
                If GetTaskShapeType(shp).ToLower = "dependency link" Then

                    fromLinkID = Dependencies.GetDependencyLinkFromShapeID(shp)
                    toLinkID = Dependencies.GetDependencyLinkToShapeID(shp)

                    lsvDependencies.Items.Add(GetLinkShapeText(pres, slideID, fromLinkID))
                    lsvDependencies.Items(lsvDependencies.Items.Count - 1).SubItems.Add(GetLinkShapeText(pres, slideID, toLinkID))
                    lsvDependencies.Items(lsvDependencies.Items.Count - 1).SubItems.Add(Dependencies.GetDependencyLinkType(shp))

                    ReDim Preserve _fromShpIds(lsvDependencies.Items.Count - 1)
                    _fromShpIds(lsvDependencies.Items.Count - 1) = fromLinkID

                    ReDim Preserve _toShpIDs(lsvDependencies.Items.Count - 1)
                    _toShpIDs(lsvDependencies.Items.Count - 1) = toLinkID

                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Looks up the shape by ID and reads its text from the Gantt text box when the task is
    ''' Gantt-formatted, or from the main shape of its group otherwise.
    ''' </summary>
    Private Function GetLinkShapeText(ByVal pres As PowerPoint.Presentation, ByVal slideID As Integer, ByVal shpID As Integer) As String

        Dim shp As PowerPoint.Shape = Nothing

        Dim shpText As String = ""

        shp = GetTaskShapeByID(pres, slideID, shpID)

        If TaskIsFormattedGantt(shp) Then
            shpText = GetGanttTaskTextBox(shp).TextFrame.TextRange.Text
        Else
            shpText = GetGroupedTaskMainShape(shp).TextFrame.TextRange.Text
        End If

        Return shpText

    End Function

    Private Sub PPTApp_SlideSelectionChanged(ByVal SldRange As PowerPoint.SlideRange) Handles _pptApp.SlideSelectionChanged

        ' The event keeps firing while the form is hidden, so the refresh is skipped until the
        ' form is visible.
        If Not Me.Visible Then Exit Sub

        ' Replaces the rows with the links on the newly selected slide, discarding any pairs that
        ' were found but not yet drawn.
        PopulateExistingLinks()

    End Sub

    Private Sub btnDeleteSelectedLinks_Click(sender As Object, e As EventArgs) Handles btnDeleteSelectedLinks.Click
        DeleteLinks()
    End Sub

    ''' <summary>
    ''' Deletes the link between each selected row's stored from and to shapes in one undo step. The
    ''' rows themselves stay listed until the list is next rebuilt.
    ''' </summary>
    Private Sub DeleteLinks()

        Dim pres As PowerPoint.Presentation = PPTUtilities.GetActivePpt()
        Dim slideID As Integer = PPTUtilities.GetActiveSlideID()

        Globals.PresentationPro.PPTApp.StartNewUndoEntry()

        For i As Integer = 0 To lsvDependencies.Items.Count - 1

            If lsvDependencies.Items(i).Selected = True Then
                Dependencies.DeleteLink(pres, slideID, _fromShpIds(i), _toShpIDs(i))

            End If
        Next

    End Sub

    Private Sub btnDeleteAllLinks_Click(sender As Object, e As EventArgs) Handles btnDeleteAllLinks.Click
        ' Removes the links on the active slide without touching the list view or the stored shape
        ' ID arrays.
        Dependencies.DeleteAllLinks(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID())
    End Sub
End Class
