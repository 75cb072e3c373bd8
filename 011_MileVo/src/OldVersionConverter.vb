' Converts the shapes on one slide into the newer comma-separated naming scheme. A shared entry
' point checks the active slide and hands off to a wizard; an instance then works on a fixed slide
' ID and a list of project files. ConvertTaskShapes is the main path: it names dependency
' connectors first, then matches each task shape to project tasks and renames the shapes around it
' (reference, Gantt, grouped, clip and progress-bar shapes). After that it deletes the queued
' shapes and reads link types from the projects. ConvertTimeline, ConvertLegendShapes and
' AddDisplayDatesInShapeNames are separate public steps. The methods share the _error flag and the
' _shpsToDelete queue.
Imports NetOffice.MSProjectApi.Enums
Imports BRASATEC_Presentation_Pro
Imports CyraVik.Common.Extensions
Imports Microsoft.Office.Core
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
''' <summary>
''' Converts old-version shapes on one slide, found by slide ID, to "BRASATEC ..." names. It links
''' them to project tasks through the slide's match and code fields. Failures set ConverterError,
''' and shapes to remove are queued and deleted together.
''' </summary>
Public Class OldVersionConverter
    Private _pres As PowerPoint.Presentation
    Private _slideID As Integer
    ''' <summary>
    ''' Chooses how ConvertTaskShape reads a task shape's alt text. "Unique ID", "ID" and "Category
    ''' + Unique ID" each have their own case, and any other value is passed to
    ''' MSPUtilities.GetUIDsByField as a project field name; ConvertReferenceShape also picks its
    ''' matching rule from it.
    ''' </summary>
    Private _slideMatchField As String
    ''' <summary>
    ''' Copied unchanged into every converted task shape's alt text after "MSP CF:".
    ''' </summary>
    Private _slideCodeField As String
    ''' <summary>
    ''' ConvertTaskShapes resolves tasks only in the first file. GetShapeCategory and
    ''' UpdateDependencyTypes go through every file in order.
    ''' </summary>
    Private _prjFiles() As String
    ''' <summary>
    ''' Set True by ConvertTaskShape when a shape cannot be matched, which stops the
    ''' ConvertTaskShapes loop. Only the constructor sets it back to False.
    ''' </summary>
    Private _error As Boolean
    ''' <summary>
    ''' Nothing stands for an empty queue. AddShapeToDeleteIntoArray grows it one slot at a time,
    ''' and DeleteShapesMarkedForDeletion deletes its shapes and sets it back to Nothing.
    ''' </summary>
    Private _shpsToDelete() As PowerPoint.Shape

#Region "Properties"
    ''' <summary>
    ''' Lets the caller find out, after ConvertTaskShapes, whether a task shape could not be matched
    ''' and the conversion stopped early.
    ''' </summary>
    Public ReadOnly Property ConverterError() As Boolean
        Get
            Return _error
        End Get
    End Property

    Public Property Presentation() As PowerPoint.Presentation
        Get
            Return _pres
        End Get
        Set(value As PowerPoint.Presentation)
            _pres = value
        End Set
    End Property

    ''' <summary>
    ''' Every method looks the slide up by this ID each time it scans, so setting it sends later
    ''' calls to another slide.
    ''' </summary>
    Public Property SlideID() As Integer
        Get
            Return _slideID
        End Get
        Set(value As Integer)
            _slideID = value
        End Set
    End Property

    Public Shared ReadOnly Property OldVersionShapeNames() As String()
        Get
            ' A new array is built on every read, so a caller that changes the returned array does
            ' not change later reads. OldVersionShapesExistOnSlide compares whole shape names with
            ' these entries.
            Dim names() As String =
            {
                "StatLine:",
                "Clip:",
                "ProgressBar:",
                "Line:",
                "Conn:",
                "TextFrame",
                "Milestone-BL",
                "Milestone-DL",
                "Milestone-Ref1",
                "Milestone",
                "Milestone-S",
                "Milestone-F",
                "Summary-BL",
                "Summary-Ref1",
                "Summary",
                "Task-BL",
                "Task-Ref1",
                "Task",
                "LegendMS:",
                "TimeLineLegend:",
                "LegendSummary:",
                "LegendTask:",
                "LegendTaskComplete:",
                "LegendCmpMS:",
                "LegendProgress:",
                "MatchIdLegend:",
                "LegendCustom:",
                "Year:",
                "DateVLine:",
                "Start:",
                "Date:",
                "QStart:",
                "QDate:"
            }
            Return names
        End Get
    End Property
#End Region

#Region "Methods"
    'This function determines whether the active slide is free of old version objects, offering to convert them if it is not. 
    Public Shared Function OldVersionConverted() As Boolean
        ' Stays False when the user answers No, so a declined conversion reports that the slide is
        ' not ready.
        OldVersionConverted = False
        If OldVersionShapesExistOnSlide(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID) Then
            If MsgBox("Shapes on this slide were created with the old version of Presentation Pro. In order to use the current version, you must convert these shapes. Would you like to continue?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Presentation Professional") = MsgBoxResult.Yes Then
                Dim frm As New frmOldVersionConverterWizard
                ' The result is read from the form's SuccessfulConversion after ShowCenteredIn
                ' returns, and the form is then disposed.
                frm.ShowCenteredIn(PresentationPro.PPTWindow, True)
                OldVersionConverted = frm.SuccessfulConversion
                frm.Dispose()
            End If
        Else
            ' A slide with no old-version names needs no conversion and counts as converted.
            OldVersionConverted = True
        End If
    End Function

    ''' <summary>
    ''' Stores the slide and project context only; no shape is touched until one of the Convert
    ''' methods runs. PrjFiles must hold at least one path, because ConvertTaskShapes opens element
    ''' 0.
    ''' </summary>
    Public Sub New(Pres As PowerPoint.Presentation, SlideID As Integer, MatchField As String, CodeField As String, PrjFiles() As String)
        _pres = Pres
        _slideID = SlideID
        _slideMatchField = MatchField
        _slideCodeField = CodeField
        _prjFiles = PrjFiles
        _shpsToDelete = Nothing
        _error = False
    End Sub

    ''' <summary>
    ''' Renames the timeline date and grid shapes into the "SSI Timeline Shape - " format, then
    ''' rebuilds the slide's timeline while keeping its row styles. The earliest and latest dates
    ''' seen in increment names become the range that ConvertTimelineYears uses.
    ''' </summary>
    Public Sub ConvertTimeline()
        Dim shp As PowerPoint.Shape
        Dim Start As Date
        Dim Finish As Date
        Dim VLineDate As Date
        Dim baseRGB As Integer
        Dim stlRowCat As ShapeStyles = Nothing
        Dim stlRowMS As ShapeStyles = Nothing
        Dim stlRowClip As ShapeStyles = Nothing
        ' Start and Finish begin at opposite extremes, so the first date read lowers Start and
        ' raises Finish.
        Start = DateTime.MaxValue
        Finish = DateTime.MinValue
        ' The colour of the topmost date shape is the reference that decides "contrasting" versus
        ' "not contrasting" for each increment.
        baseRGB = GetTimelineBaseRGB(_slideID)
        For Each shp In _pres.Slides.FindBySlideID(_slideID).Shapes
            Select Case True
                ' Mid is 1-based, so after a six-character prefix the date starts at character 7.
                ' For example, "Start:3/1/2020" gives "3/1/2020", which the assignment converts to
                ' a Date.
                Case Left(shp.Name.ToLower, 6) = "start:", Left(shp.Name.ToLower, 6) = "qdate:"
                    VLineDate = Mid(shp.Name, 7)
                    ConvertTimelineIncrement(shp, baseRGB)
                Case Left(shp.Name.ToLower, 7) = "qstart:"
                    VLineDate = Mid(shp.Name, 8)
                    ConvertTimelineIncrement(shp, baseRGB)
                Case Left(shp.Name.ToLower, 5) = "date:"
                    VLineDate = Mid(shp.Name, 6)
                    ConvertTimelineIncrement(shp, baseRGB)
                ' Grid lines carry no date. They only get the gridline name, and VLineDate keeps
                ' the value from the previous shape.
                Case Left(shp.Name.ToLower, 9) = "datevline"
                    ConvertTimelineGridLine(shp)
            End Select

            If VLineDate < Start Then Start = VLineDate
            If VLineDate > Finish Then Finish = VLineDate
        Next

        ' Year shapes are converted after the scan, because the final year's name uses the Finish
        ' found above.
        ConvertTimelineYears(_slideID, Start, Finish)
        Dim slideTimeline As Timeline = Timeline.ReturnTimelineObject(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID)
        ' The row styles are read while the old timeline still exists, because DestroyTimeline
        ' removes the shapes they are read from.
        Timeline.GetTimelineRowShapeStyles(slideTimeline, stlRowCat, stlRowMS, stlRowClip)
        Timeline.DestroyTimeline(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID)
        ' Assigning the margin to itself runs the property's setter with its current value before
        ' CreateTimeline uses the object.
        slideTimeline.RightMargin = slideTimeline.RightMargin
        slideTimeline.CreateTimeline(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID)
        ' Puts back the category, milestone and clip row styles saved before the rebuild.
        Timeline.SetTimelineRowShapeStyles(slideTimeline, stlRowCat, stlRowMS, stlRowClip)
    End Sub

    ''' <summary>
    ''' Returns the fill colour of the date or year shape with the smallest Top. For example, shapes
    ''' at Top 40 and Top 20 give the colour of the one at 20. If no shape qualifies, the result is
    ''' 0, the Integer default.
    ''' </summary>
    Private Function GetTimelineBaseRGB(slideID As Integer) As Integer
        ' A shape can set the colour only if its Top is below this starting value.
        Dim minHeight As Double = 10000
        For Each shp As PowerPoint.Shape In _pres.Slides.FindBySlideID(slideID).Shapes
            If Left(shp.Name.ToLower, 6) = "start:" Or Left(shp.Name.ToLower, 6) = "qdate:" Or Left(shp.Name.ToLower, 7) = "qstart:" Or Left(shp.Name.ToLower, 5) = "date:" Or Left(shp.Name.ToLower, 5) = "year:" Then
                If shp.Top < minHeight Then
                    minHeight = shp.Top
                    GetTimelineBaseRGB = shp.Fill.ForeColor.RGB
                End If
                ' The scan stops after the first year shape, so shapes after it in z-order are not
                ' considered.
                If Left(shp.Name.ToLower, 5) = "year:" Then Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' For example, shape ID 7 becomes "SSI Timeline Shape - 7,gridline".
    ''' </summary>
    Private Sub ConvertTimelineGridLine(shp As PowerPoint.Shape)
        shp.Name = "SSI Timeline Shape - " & CStr(shp.Id) & ",gridline"
    End Sub
    Private Sub ConvertTimelineIncrement(shp As PowerPoint.Shape, baseRGB As Integer)
        ' For example, id 12 and "QStart:1/1/2020" in a non-base colour give "SSI Timeline
        ' Shape - 12,increment,contrasting,Quarter,Q#-yyyy,1/1/2020".
        Dim strBase As String = "SSI Timeline Shape - " & CStr(shp.Id) & ",increment"
        Dim strContrast As String
        Dim strUnit As String
        Dim strMajorFormat As String
        ' This is only a fallback. ConvertTimeline calls this method only for the four prefixes
        ' handled below, so the text after the prefix replaces it.
        Dim defaultDate As String = Format(Today, "M/d/yyyy")
        ' Names starting with "q" (QDate:, QStart:) are quarter increments; Start: and Date: are
        ' monthly.
        If Left(shp.Name.ToLower, 1) <> "q" Then
            strUnit = "Month"
            strMajorFormat = "MM - number"
        Else
            strUnit = "Quarter"
            strMajorFormat = "Q#-yyyy"
        End If
        ' The fill colour must equal the base colour exactly to count as "not contrasting".
        If shp.Fill.ForeColor.RGB = baseRGB Then
            strContrast = "not contrasting"
        Else
            strContrast = "contrasting"
        End If
        ' The date text after the prefix is copied as written, without being parsed, into the last
        ' field of the new name.
        Select Case True
            Case Left(shp.Name.ToLower, 6) = "start:", Left(shp.Name.ToLower, 6) = "qdate:"
                defaultDate = Mid(shp.Name, 7)
            Case Left(shp.Name.ToLower, 7) = "qstart:"
                defaultDate = Mid(shp.Name, 8)
            Case Left(shp.Name.ToLower, 5) = "date:"
                defaultDate = Mid(shp.Name, 6)
        End Select
        shp.Name = strBase & "," & strContrast & "," & strUnit & "," & strMajorFormat & "," & defaultDate
    End Sub

    ''' <summary>
    ''' Renames year label shapes into yearly increments. Each year before the finish year gets
    ''' December 1 of that year as its date, and the finish year or any later one gets Finish
    ''' itself.
    ''' </summary>
    Private Sub ConvertTimelineYears(slideID As Integer, Start As Date, Finish As Date)
        Dim strBase As String
        Dim year As String
        For Each shp As PowerPoint.Shape In _pres.Slides.FindBySlideID(slideID).Shapes
            ' The whole name must be "year:" in any letter case. A name with text after the colon
            ' is not converted here.
            If shp.Name.ToLower = "year:" Then
                strBase = "SSI Timeline Shape - " & CStr(shp.Id) & ",increment"
                ' The year comes from the shape's visible text, so CInt raises an exception if
                ' that text is not a number.
                year = shp.TextFrame.TextRange.Text
                ' For example, with Finish 3/15/2020, text "2019" gives ",Year,yyyy,12/1/2019",
                ' and text "2020" gives ",Year,yyyy," followed by CStr(Finish).
                If CInt(year) < Finish.Year Then
                    shp.Name = strBase & ",not contrasting,Year,yyyy,12/1/" & year
                Else
                    shp.Name = strBase & ",not contrasting,Year,yyyy," & CStr(Finish)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Drives task conversion: it names dependency connectors, converts each task, summary,
    ''' milestone and status-line shape in slide order, deletes the queued and leftover shapes, and
    ''' then sets link types from the project files. The progress form is closed at the end.
    ''' </summary>
    Public Sub ConvertTaskShapes()
        Dim shp As PowerPoint.Shape
        Dim prj As NetOffice.MSProjectApi.Project
        Dim pb As ProgressBarIncrementer
        ' Task lookups in ConvertTaskShape and ConvertReferenceShape use only the first project
        ' file.
        prj = MSPUtilities.SetProjectObject(_prjFiles(0))
        Dim slideShapeCount As Integer
        slideShapeCount = _pres.Slides.FindBySlideID(_slideID).Shapes.Count
        ' One progress step per shape on the slide, whether or not the shape is converted.
        pb = New ProgressBarIncrementer(slideShapeCount)
        pb.ShowProgressBarForm("Processing...")
        'Dependency Links have to be converted first, because they contain information needed to render progress bars and shape titles possible later. 
        ConvertDependencyLinks()
        For Each shp In _pres.Slides.FindBySlideID(_slideID).Shapes
            ' Names are compared exactly and with case, so shapes already renamed earlier in the
            ' loop are not matched again.
            Select Case shp.Name
                Case "Task", "Summary", "Milestone"
                    ConvertTaskShape(shp, prj)
                Case "StatLine:"
                    Try
                        ' A Date status date is written in the invariant "s" pattern, for example
                        ' "BRASATEC Status Line Shape,2020-03-15T00:00:00". Any other value is
                        ' appended as it is.
                        shp.Name = "BRASATEC Status Line Shape," & If(TypeOf prj.StatusDate Is Date, CDate(prj.StatusDate).ToString("s", Globalization.CultureInfo.InvariantCulture), prj.StatusDate)
                    Catch ex As Exception
                        ' A status line that cannot be named, for example when reading StatusDate
                        ' fails, is queued and removed with the other queued shapes.
                        AddShapeToDeleteIntoArray(shp)
                    End Try
            End Select
            pb.IncrementProgressBar()
            ' The first unmatched task ends the loop. The queued deletions and the link-type
            ' update still run afterwards.
            If _error = True Then Exit For
        Next
        ' Deletion runs before UpdateDependencyTypes, so that method scans only the shapes that
        ' remain.
        DeleteShapesMarkedForDeletion()
        UpdateDependencyTypes()
        pb.CloseProgressBarForm()
    End Sub

    ''' <summary>
    ''' Resolves a task shape's old alt text into project Unique IDs according to _slideMatchField,
    ''' renames the shape, then converts its related shapes. Its alt text is rewritten last, in the
    ''' "MSP UIDs:" format.
    ''' </summary>
    Private Sub ConvertTaskShape(shp As PowerPoint.Shape, prj As NetOffice.MSProjectApi.Project)
        Dim shpUIDs() As String
        Dim shpMatchField As String = "Unique ID"
        Dim shpMSPCat As String = ""
        Dim MSPCat As String
        ' The old alt text holds one or more comma-separated keys whose meaning depends on the
        ' match field.
        shpUIDs = Strings.Split(shp.AlternativeText, ",")
        ' A shape linked to more than one key is turned into a summary shape before it is renamed.
        If shpUIDs.Length > 1 Then Task.UpdateTaskShapeType(shp, "Summary")
        Select Case _slideMatchField
            Case "Unique ID"
                shpMatchField = "Unique ID"
                If IsNumeric(shpUIDs(0)) Then
                    ' The new name puts the ID, the old name (Task, Summary or Milestone), the
                    ' style and fixed start and finish dates in fixed order.
                    ' ConvertProgressBarShape comes after the rename because it reads the task ID
                    ' from the new name through Task.GetTaskShapeID.
                    shp.Name = "BRASATEC Task Shape," & shp.Id & "," & shp.Name & "," & ShapeStyles.GetShapeType(shp) & ",1/1/2019 8:00 AM,2/1/2019 5:00 PM"
                    ConvertProgressBarShape(shp)
                Else
                    ' Cancel or a non-numeric entry stops the conversion.
                    If MsgBox("Error - """ & shpUIDs(0) & """ is not a valid Unique ID for the shape """ & shp.TextFrame.TextRange.Text & """. Please enter the Microsoft Project Unique ID you would like to map to this shape.", vbOKCancel + vbQuestion, "BRASATEC Presentation Professional") = MsgBoxResult.Ok Then
                        ' The user's entry replaces only the first key; any further keys are kept
                        ' as they were.
                        Dim enteredUID As String = InputBox("Enter the Unique ID that maps to  """ & shp.TextFrame.TextRange.Text & """.", "BRASATEC Presentation Professional")
                        If IsNumeric(enteredUID) Then
                            shpUIDs(0) = enteredUID
                            shp.Name = "BRASATEC Task Shape," & shp.Id & "," & shp.Name & "," & ShapeStyles.GetShapeType(shp) & ",1/1/2019 8:00 AM,2/1/2019 5:00 PM"
                            ConvertProgressBarShape(shp)
                        Else
                            MsgBox("Conversion could not be completed.", vbCritical, "BRASATEC Presentation Professional")
                            _error = True
                        End If
                    Else
                        MsgBox("Conversion could not be completed.", vbCritical, "BRASATEC Presentation Professional")
                        _error = True
                    End If
                End If
            Case "ID"
                shpMatchField = "Unique ID"
                Try
                    ' The old alt text holds a task ID here. The task it selects supplies the
                    ' Unique ID, and only the first key is converted.
                    shpUIDs(0) = prj.Tasks(shpUIDs(0)).UniqueID
                    shp.Name = "BRASATEC Task Shape," & shp.Id & "," & shp.Name & "," & ShapeStyles.GetShapeType(shp) & ",1/1/2019 8:00 AM,2/1/2019 5:00 PM"
                    ConvertProgressBarShape(shp)
                Catch ex As Exception
                    ' Any failure in the lookup, such as an ID missing from the project, stops the
                    ' conversion with _error.
                    MsgBox("Error - Task ID" & shpUIDs(0) & " was not found in the project you selected. Conversion could not be completed.", vbCritical, "BRASATEC Presentation Professional")
                    _error = True
                End Try
            Case "Category + Unique ID"
                ' The category is the first project category that prefixes the alt text. It is
                ' recorded as ",MSP Cat:" only when one is found.
                MSPCat = GetShapeCategory(shp)
                If MSPCat <> "" Then shpMSPCat = ",MSP Cat:" & MSPCat
                shpMatchField = "Unique ID"
                shpUIDs = GetCategoryUIDs(MSPCat, shpUIDs)
                ' Every key left after removing the category prefix must be an integer; otherwise
                ' the whole conversion stops.
                If shpUIDs Is Nothing OrElse Not ArrayUtilities.AllItemsInArrayAreInteger(shpUIDs) Then
                    MsgBox("Error - matching Unique IDs could not be found in Project Catergory """ & MSPCat & """ Conversion could not be completed.", vbCritical, "BRASATEC Presentation Professional")
                    _error = True
                Else
                    shp.Name = "BRASATEC Task Shape," & shp.Id & "," & shp.Name & "," & ShapeStyles.GetShapeType(shp) & ",1/1/2019 8:00 AM,2/1/2019 5:00 PM"
                    ConvertProgressBarShape(shp)
                End If
            Case Else
                shpMatchField = _slideMatchField
                Try
                    ' For any other match field, the whole alt text is looked up as a value of
                    ' that project field, and the Unique IDs found become the keys.
                    shpUIDs = MSPUtilities.GetUIDsByField(prj, shpMatchField, shp.AlternativeText).Select(Function(x) x.ToString).ToArray
                    If ShapeStyles.ShapeStyleIsMilestoneShape(ShapeStyles.GetShapeType(shp)) Then
                        ' A shape matched by field value is named as a Summary, and a
                        ' milestone-style shape becomes a rectangle to fit that type.
                        shp.AutoShapeType = MsoAutoShapeType.msoShapeRectangle
                    End If
                    ' Unlike the other cases, no progress bar is linked to the shape here.
                    shp.Name = "BRASATEC Task Shape," & shp.Id & ",Summary," & ShapeStyles.GetShapeType(shp) & ",1/1/2019 8:00 AM,2/1/2019 5:00 PM"
                Catch ex As Exception
                    MsgBox("Error - the field you are using to match shapes (" & shpMatchField & ") does not contain any tasks, summaries, or milestones with the value """ & shp.AlternativeText & """ in the project file selected. Conversion could not be completed.", vbCritical, "BRASATEC Presentation Professional")
                    _error = True
                End Try
        End Select
        ' The related shapes are converted before the alt text is replaced, because they are
        ' matched by comparing their alt text with the task's old alt text.
        If _error = False Then
            ConvertReferenceShapes(shp, prj, shpUIDs)
            ConvertGanttShapes(shp)
            ConvertGroupedShapes(shp)
            ConvertClips(shp)
            ' For example, keys "101","102", match field Unique ID and code field "Text1" give
            ' "MSP UIDs:101;102,MSP MF:Unique ID,MSP CF:Text1".
            shp.AlternativeText = "MSP UIDs:" & Join(shpUIDs, ";") & ",MSP MF:" & shpMatchField & ",MSP CF:" & _slideCodeField & shpMSPCat
            ' Writes the same alt text onto the shape that Task.GetTaskShapeByID returns for this
            ' ID, so lookups through that method see it as well.
            Task.GetTaskShapeByID(_pres, _slideID, shp.Id).AlternativeText = shp.AlternativeText
        End If
    End Sub

    ''' <summary>
    ''' Opens every project file and returns the first project category, in file order, that is a
    ''' prefix of the shape's alt text. It returns an empty string when none matches. For example,
    ''' with categories "ABC" and "AB", alt text "AB12" returns "AB".
    ''' </summary>
    Private Function GetShapeCategory(shp As PowerPoint.Shape) As String
        Dim allMSPCats() As String = Nothing
        Dim iC As Integer = 0
        Dim iP As Integer = 0
        Dim prj As NetOffice.MSProjectApi.Project = Nothing
        Dim MSPCat As String = ""
        ' Files that SetProjectObject cannot open (Nothing) add no category, so allMSPCats can
        ' stay Nothing.
        For iP = 0 To UBound(_prjFiles)
            prj = MSPUtilities.SetProjectObject(_prjFiles(iP))
            If Not prj Is Nothing Then
                ReDim Preserve allMSPCats(iC)
                allMSPCats(iC) = MSPUtilities.GetProjectCategory(prj)
                iC = iC + 1
            End If
        Next
        If allMSPCats IsNot Nothing Then
            For iP = 0 To UBound(allMSPCats)
                If Left(shp.AlternativeText, allMSPCats(iP).Length) = allMSPCats(iP) Then
                    MSPCat = allMSPCats(iP)
                    Exit For
                End If
            Next
        End If
        GetShapeCategory = MSPCat
    End Function

    ''' <summary>
    ''' Removes the category's length in characters from the front of each key. It changes the
    ''' passed array in place and returns the same array. For example, "AB12" with category "AB"
    ''' gives "12". An empty category leaves the keys unchanged.
    ''' </summary>
    Private Function GetCategoryUIDs(category As String, UIDs() As String) As String()
        Dim i As Integer
        For i = 0 To UBound(UIDs)
            If category.Length > 0 Then UIDs(i) = Mid(UIDs(i), category.Length + 1)
        Next
        GetCategoryUIDs = UIDs
    End Function

    ''' <summary>
    ''' Pairs a task shape with its old start and finish milestone end shapes, Milestone-S and
    ''' Milestone-F. An end shape must have the same alt text and exactly the same Top as the task.
    ''' When both ends are found, the three are grouped under a new task-shape name.
    ''' </summary>
    Private Sub ConvertGroupedShapes(ogShape As PowerPoint.Shape)
        Dim shp As PowerPoint.Shape
        Dim MSStart As PowerPoint.Shape = Nothing
        Dim MSFinish As PowerPoint.Shape = Nothing
        Dim strGroupShapeType As String = ""
        Dim strSideSuffix As String = "- Left"
        Dim newGroup As PowerPoint.Shape
        Dim shapeTaskType As String
        shapeTaskType = Task.GetTaskShapeType(ogShape)
        For Each shp In _pres.Slides.FindBySlideID(_slideID).Shapes
            If shp.Name = "Milestone-S" Or shp.Name = "Milestone-F" Then
                If shp.AlternativeText = ogShape.AlternativeText Then
                    If shp.Top = ogShape.Top Then
                        Select Case shp.Name
                            Case "Milestone-S"
                                strSideSuffix = "- Left"
                                MSStart = shp
                            Case "Milestone-F"
                                strSideSuffix = "- Right"
                                MSFinish = shp
                        End Select
                        ' For example, task ID 5 of type Task with a diamond start end gives
                        ' "BRASATEC Task Shape,5,Task,msoShapeDiamond- Left", using the enum
                        ' member name of the shape type.
                        shp.Name = "BRASATEC Task Shape," & ogShape.Id & "," & shapeTaskType & "," & shp.AutoShapeType.ToString & strSideSuffix
                        ' The grouped style comes from the last end shape renamed, so the finish
                        ' end decides it when the two ends differ.
                        strGroupShapeType = GetGroupedShapeType(shp)
                    End If
                End If
            End If
        Next
        ' With only one end found, that end keeps its new name but is not grouped, and the task
        ' keeps its own shape type.
        If MSStart IsNot Nothing And MSFinish IsNot Nothing Then
            ' The end shapes' text is cleared so only the task shape shows a label inside the
            ' group.
            MSStart.TextFrame.TextRange.Text = ""
            MSFinish.TextFrame.TextRange.Text = ""
            ogShape.AutoShapeType = MsoAutoShapeType.msoShapeRectangle
            Task.UpdateTaskShapeStyle(ogShape, "Rectangle")
            ' Shapes.Range selects by the current names, so the task and end shapes must already
            ' carry their new names here.
            newGroup = _pres.Slides.FindBySlideID(_slideID).Shapes.Range(New String() {ogShape.Name, MSStart.Name, MSFinish.Name}).Group
            ' The group takes the task's ID and type, the "... W/Bar" style, and start and finish
            ' read from the task shape.
            newGroup.Name = "BRASATEC Task Shape," & ogShape.Id & "," & shapeTaskType & "," & strGroupShapeType & "," & Task.GetTaskShapeStart(ogShape).ToString & "," & Task.GetTaskShapeFinish(ogShape).ToString
            newGroup.AlternativeText = ogShape.AlternativeText
        End If
    End Sub

    ''' <summary>
    ''' Maps the end shape's autoshape type to a grouped style name. Types not listed give an empty
    ''' string.
    ''' </summary>
    Private Function GetGroupedShapeType(outerShape As PowerPoint.Shape) As String
        GetGroupedShapeType = ""
        Select Case outerShape.AutoShapeType
            Case MsoAutoShapeType.msoShapeOval
                GetGroupedShapeType = "Circles W/Bar"
            Case MsoAutoShapeType.msoShape5pointStar
                GetGroupedShapeType = "Stars W/Bar"
            Case MsoAutoShapeType.msoShapeDiamond
                GetGroupedShapeType = "Diamonds W/Bar"
            Case MsoAutoShapeType.msoShapeIsoscelesTriangle
                GetGroupedShapeType = "Up Triangles W/Bar"
            Case MsoAutoShapeType.msoShapeFlowchartMerge
                GetGroupedShapeType = "Down Triangles W/Bar"
            Case MsoAutoShapeType.msoShapeUpArrow
                GetGroupedShapeType = "Up Arrows W/Bar"
            Case MsoAutoShapeType.msoShapeDownArrow
                GetGroupedShapeType = "Down Arrows W/Bar"
        End Select
    End Function

    ''' <summary>
    ''' Links a task shape to one old "Line:" shape and one "TextFrame" shape and renames them as
    ''' its Gantt line and Gantt text. The scan ends once both have been found.
    ''' </summary>
    Private Sub ConvertGanttShapes(ogShape As PowerPoint.Shape)
        Dim shp As PowerPoint.Shape
        Dim linkLine As PowerPoint.Shape = Nothing
        Dim linkLineText As PowerPoint.Shape = Nothing
        For Each shp In _pres.Slides.FindBySlideID(_slideID).Shapes
            If linkLine IsNot Nothing And linkLineText IsNot Nothing Then
                Exit For
            Else
                If shp.Name = "Line:" Then
                    ' Lines that connect two shapes are reference connectors and are left for
                    ' ConvertReferenceConnectorLine.
                    If linkLine Is Nothing AndAlso LineShapeIsReferenceConnector(shp) = False Then
                        linkLine = shp
                        ' Among the plain lines, the one whose Top is closest to the task's bottom
                        ' edge wins. For example, a task at Top 100 and Height 20 has its bottom
                        ' at 120, so lines at 125 and 118 are 5 and 2 away, and the one at 118 is
                        ' chosen.
                        Dim deltaHeight As Double = Math.Abs(shp.Top - (ogShape.Top + ogShape.Height))
                        For Each newShp As PowerPoint.Shape In _pres.Slides.FindBySlideID(_slideID).Shapes
                            If newShp.Name = "Line:" And newShp IsNot shp Then
                                If LineShapeIsReferenceConnector(newShp) = False Then
                                    If Math.Abs(newShp.Top - (ogShape.Top + ogShape.Height)) < deltaHeight Then
                                        linkLine = newShp
                                        deltaHeight = Math.Abs(newShp.Top - (ogShape.Top + ogShape.Height))
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
                If shp.Name = "TextFrame" Then
                    If linkLineText Is Nothing Then
                        If shp.AlternativeText = ogShape.AlternativeText Then
                            ' The text frame must have the task's old alt text and overlap the
                            ' task vertically. Overlap is tested at one-point steps from the
                            ' rounded Top to its bottom edge.
                            Dim shpTop As Integer = shp.Top
                            For i As Integer = shpTop To shp.Top + shp.Height
                                If i >= ogShape.Top And i <= ogShape.Top + ogShape.Height Then
                                    linkLineText = shp
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        Next
        ' Renamed lines no longer read "Line:", so a later task cannot take them. Lines and text
        ' frames that are never picked are deleted in DeleteShapesMarkedForDeletion.
        If linkLine IsNot Nothing Then linkLine.Name = "BRASATEC Task Shape," & ogShape.Id & ",Gantt Line"
        If linkLineText IsNot Nothing Then linkLineText.Name = "BRASATEC Task Shape," & ogShape.Id & ",Gantt Text"
    End Sub

    ''' <summary>
    ''' A line counts as a reference connector only if reading both connected ends succeeds. Any
    ''' exception from either read makes it a plain line.
    ''' </summary>
    Private Function LineShapeIsReferenceConnector(lineShp As PowerPoint.Shape) As Boolean
        Dim x As PowerPoint.Shape
        LineShapeIsReferenceConnector = False
        Try
            'Get Begin/End connected shapes. 
            x = lineShp.ConnectorFormat.BeginConnectedShape
            x = lineShp.ConnectorFormat.EndConnectedShape
            LineShapeIsReferenceConnector = True
        Catch ex As Exception
            LineShapeIsReferenceConnector = False
        End Try
    End Function

    ''' <summary>
    ''' Renames the reference shapes of one task: "-BL" names become Baseline, Milestone-DL becomes
    ''' Deadline and "-Ref1" names become Other. Names must match exactly, so reference shapes
    ''' converted for an earlier task are skipped.
    ''' </summary>
    Private Sub ConvertReferenceShapes(ogShape As PowerPoint.Shape, prj As NetOffice.MSProjectApi.Project, shpUIDs() As String)
        'Checks shapes on current slide for Reference Shapes and converts each of them. 
        If shpUIDs IsNot Nothing Then
            For Each shp In _pres.Slides.FindBySlideID(_slideID).Shapes
                Dim shpName = shp.Name
                If shpName = "Milestone-BL" OrElse shpName = "Task-BL" OrElse shpName = "Summary-BL" Then
                    ConvertReferenceShape(shp, TaskReferenceType.Baseline, ogShape, prj, shpUIDs)
                ElseIf shpName = "Milestone-DL" Then
                    ConvertReferenceShape(shp, TaskReferenceType.Deadline, ogShape, prj, shpUIDs)
                ElseIf shpName = "Milestone-Ref1" OrElse shpName = "Task-Ref1" OrElse shpName = "Summary-Ref1" Then
                    ConvertReferenceShape(shp, TaskReferenceType.Other, ogShape, prj, shpUIDs)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Renames a reference shape when its keys match the task's keys, sets its alt text to the
    ''' project date fields it shows, and queues it for deletion when the project gives no usable
    ''' date.
    ''' </summary>
    Private Sub ConvertReferenceShape(refShp As PowerPoint.Shape, refType As TaskReferenceType, ogShape As PowerPoint.Shape, prj As NetOffice.MSProjectApi.Project, shpUIDs() As String)
        ' Checks the UIDs associated with reference shape against those associated with original shape. 
        ' If they match, the reference shape is converted.
        Dim uid() As String
        Dim fieldName As String
        Dim shpProjectDate As DateTime
        ' Any name containing "milestone" is handled as a milestone reference, including
        ' Milestone-DL, so only Baseline and Other reach the task branch below.
        If refShp.Name.ToLower.Contains("milestone") Then
            fieldName = "Milestone"
        Else
            fieldName = "Task"
        End If
        ' With a Unique ID match field, the reference shape's own IDs are compared. Otherwise a
        ' reference shape matches only when its alt text equals the task's old alt text, and the
        ' task's IDs are reused. The comparison is
        ' order-sensitive: "1,2" does not equal "2,1".
        If _slideMatchField.Contains("Unique ID") Then
            ' The reference shape's own comma-separated keys are compared, with the category
            ' prefix removed first for the category match field.
            uid = Strings.Split(refShp.AlternativeText, ",")
            If _slideMatchField = "Category + Unique ID" Then uid = GetCategoryUIDs(GetShapeCategory(refShp), uid)
        Else
            ' For field-value matching, the task's old alt text (still unchanged at this point) is
            ' the only link between the two shapes.
            If refShp.AlternativeText <> ogShape.AlternativeText Then Exit Sub
            uid = shpUIDs
        End If
        ' Both lists are joined with ";" before comparing. For example, keys "101","102" on both
        ' shapes give "101;102" twice and match.
        If Join(uid, ";") = Join(shpUIDs, ";") Then
            ' For example, "BRASATEC Task Shape,5,Baseline Reference Milestone,<style>,..." uses
            ' the task's ID and the enum member name of the reference type.
            refShp.Name = "BRASATEC Task Shape," & ogShape.Id & "," & refType.ToString & " Reference " & fieldName & "," & ShapeStyles.GetShapeType(refShp) & ",1/1/2019 8:00 AM,2/1/2019 5:00 PM"
            If fieldName = "Milestone" Then
                Select Case refType
                    Case TaskReferenceType.Baseline
                        refShp.AlternativeText = "MSP DF:BaselineFinish"
                        ' Milestone dates are read only for the task with the first Unique ID.
                        shpProjectDate = MSPUtilities.GetTaskDate(prj.Tasks.UniqueID(CInt(shpUIDs(0))), "BaselineFinish")
                    Case TaskReferenceType.Deadline
                        refShp.AlternativeText = "MSP DF:Deadline"
                        shpProjectDate = MSPUtilities.GetTaskDate(prj.Tasks.UniqueID(CInt(shpUIDs(0))), "Deadline")
                    Case TaskReferenceType.Other
                        ' The custom document property "MSRefVal" names the project date field
                        ' that Other milestone references show.
                        refShp.AlternativeText = "MSP DF:" & PPTUtilities.GetCustomDocumentProperty("MSRefVal")
                        shpProjectDate = MSPUtilities.GetTaskDate(prj.Tasks.UniqueID(CInt(shpUIDs(0))), PPTUtilities.GetCustomDocumentProperty("MSRefVal"))
                End Select
                ' A date still at DateTime.MinValue or MaxValue counts as missing. The reference
                ' milestone and its connector line are then queued for deletion instead of being
                ' renamed.
                If shpProjectDate <> DateTime.MinValue And shpProjectDate <> DateTime.MaxValue Then
                    ConvertReferenceConnectorLine(ogShape, refShp)
                Else
                    ConvertReferenceConnectorLine(ogShape, refShp, True)
                    AddShapeToDeleteIntoArray(refShp)
                End If
            Else
                ' Both dates begin at the values that mean "missing", so they stay that way when
                ' the keys are not all integers.
                Dim shpStart As Date = DateTime.MaxValue
                Dim shpFinish As Date = DateTime.MinValue
                Dim shpUIDInts() As Integer = Nothing
                Dim refText() As String
                Select Case refType
                    Case TaskReferenceType.Baseline
                        refShp.AlternativeText = "MSP SF:BaselineStart,MSP FF:BaselineFinish"
                        If ArrayUtilities.AllItemsInArrayAreInteger(shpUIDs) = True Then
                            shpUIDInts = ArrayUtilities.ConvertArrayIntoIntArray(shpUIDs)
                            shpStart = MSPUtilities.GetMinStart(prj, shpUIDInts, "BaselineStart")
                            shpFinish = MSPUtilities.GetMinStart(prj, shpUIDInts, "BaselineFinish")
                        End If
                    Case TaskReferenceType.Other
                        ' The custom document property "TaskRefText" holds the start and finish
                        ' field names separated by a comma. For example, "Start1,Finish1" gives
                        ' "MSP SF:Start1,MSP FF:Finish1".
                        refText = Strings.Split(PPTUtilities.GetCustomDocumentProperty("TaskRefText"), ",")
                        refShp.AlternativeText = "MSP SF:" & refText(0) & ",MSP FF:" & refText(1)
                        If ArrayUtilities.AllItemsInArrayAreInteger(shpUIDs) = True Then
                            shpUIDInts = ArrayUtilities.ConvertArrayIntoIntArray(shpUIDs)
                            shpStart = MSPUtilities.GetMinStart(prj, shpUIDInts, refText(0))
                            shpFinish = MSPUtilities.GetMinStart(prj, shpUIDInts, refText(1))
                        End If
                End Select
                ' If either date is missing, the renamed task reference is queued for deletion.
                If shpStart = DateTime.MaxValue Or shpStart = DateTime.MinValue Or shpFinish = DateTime.MaxValue Or shpFinish = DateTime.MinValue Then AddShapeToDeleteIntoArray(refShp)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds the first "line:" connector joining the task and the reference shape, in either
    ''' direction, and either names it as the task's reference connector or queues it for deletion.
    ''' </summary>
    Private Sub ConvertReferenceConnectorLine(OGShp As PowerPoint.Shape, refShp As PowerPoint.Shape, Optional ByVal delete As Boolean = False)
        For Each shp As PowerPoint.Shape In _pres.Slides.FindBySlideID(_slideID).Shapes
            If shp.Name.ToLower = "line:" AndAlso LineShapeIsReferenceConnector(shp) Then
                ' The ends are compared by current name, so the task and the reference shape must
                ' both be renamed before this runs, as ConvertReferenceShape does.
                If (shp.ConnectorFormat.BeginConnectedShape.Name = OGShp.Name And shp.ConnectorFormat.EndConnectedShape.Name = refShp.Name) Or
                        (shp.ConnectorFormat.BeginConnectedShape.Name = refShp.Name And shp.ConnectorFormat.EndConnectedShape.Name = OGShp.Name) Then
                    If delete = False Then
                        ' The task ID comes from the task's new name through Task.GetTaskShapeID,
                        ' and the connector's own shape ID is appended.
                        shp.Name = "BRASATEC Task Shape," & Task.GetTaskShapeID(OGShp) & ",Reference Connector," & CStr(shp.Id)
                    Else
                        AddShapeToDeleteIntoArray(shp)
                    End If
                    Exit For
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Links every old "ProgressBar:" shape that overlaps the task vertically to the task and sets
    ''' its alt text to the percent field it shows.
    ''' </summary>
    Private Sub ConvertProgressBarShape(ogShp As PowerPoint.Shape)
        Dim shp As PowerPoint.Shape
        Dim i As Integer
        For Each shp In _pres.Slides.FindBySlideID(_slideID).Shapes
            If shp.Name = "ProgressBar:" Then
                ' Overlap is tested at one-point steps. For example, a bar at Top 102 and Height 6
                ' against a task at Top 100 and Height 20 matches at 102.
                For i = shp.Top To shp.Top + shp.Height
                    If i >= ogShp.Top And i <= ogShp.Top + ogShp.Height Then
                        ' The custom document property "HasAddProgBar" picks "% Complete" or
                        ' "Physical % Complete"; any other value, in any letter case, falls back
                        ' to "% Complete".
                        Dim pBarText As String = PPTUtilities.GetCustomDocumentProperty("HasAddProgBar")
                        shp.Name = "BRASATEC Task Shape," & Task.GetTaskShapeID(ogShp) & ",Progress Bar," & CStr(shp.Id)
                        If pBarText.ToLower <> "% complete" And pBarText.ToLower <> "physical % complete" Then pBarText = "% Complete"
                        shp.AlternativeText = "MSP %F:" & pBarText
                        Exit For
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Finds old "Clip:" shapes level with the task at its left or right edge, resizes them to
    ''' squares the task's height, renames them and groups them with the task. The group is named
    ''' after the task with a "Chevron left", "Chevron right" or "Chevron both" suffix.
    ''' </summary>
    Private Sub ConvertClips(ogShape As PowerPoint.Shape)
        Dim shp As PowerPoint.Shape
        Dim HasLeftClip As Boolean = False
        Dim HasRightClip As Boolean = False
        Dim leftClip As PowerPoint.Shape = Nothing
        Dim rightClip As PowerPoint.Shape = Nothing
        For Each shp In _pres.Slides.FindBySlideID(_slideID).Shapes
            If leftClip IsNot Nothing And rightClip IsNot Nothing Then Exit For
            If shp.Name = "Clip:" Then
                ' Positions are compared rounded to two decimals. A matching clip is then snapped
                ' to the task's exact Top.
                If Math.Round(shp.Top, 2) = Math.Round(ogShape.Top, 2) Then
                    shp.Top = ogShape.Top
                    'Check Left Side. 
                    If leftClip Is Nothing Then
                        If Math.Round(shp.Left, 2) = Math.Round(ogShape.Left, 2) Then
                            shp.Left = ogShape.Left
                            ' A clip becomes a square whose side equals the task's height.
                            shp.Width = ogShape.Height
                            shp.Height = ogShape.Height
                            HasLeftClip = True
                            shp.Name = "BRASATEC Task Shape," & ogShape.Id & "," & shp.Id & ",Chevron Clip - Left"
                            leftClip = shp
                        End If
                    End If
                    'Check Right Side. 
                    If rightClip Is Nothing Then
                        If Math.Round(shp.Left + shp.Width, 2) = Math.Round(ogShape.Left + ogShape.Width, 2) Then
                            shp.Width = ogShape.Height
                            shp.Height = ogShape.Height
                            ' For example, a task at Left 100, Width 200 and Height 20 puts its
                            ' right clip at Left 280 with Width 20.
                            shp.Left = ogShape.Left + ogShape.Width - ogShape.Height
                            HasRightClip = True
                            shp.Name = "BRASATEC Task Shape," & ogShape.Id & "," & shp.Id & ",Chevron Clip - Right"
                            rightClip = shp
                        End If
                    End If
                End If
            End If
        Next
        ' The group is built from the current names of the task and the clips, so it needs the
        ' renames above.
        If HasLeftClip = True And HasRightClip = False Then
            _pres.Slides.FindBySlideID(_slideID).Shapes.Range(New String() {ogShape.Name, leftClip.Name}).Group.Name = ogShape.Name & ",Chevron left"
        ElseIf HasLeftClip = False And HasRightClip = True Then
            _pres.Slides.FindBySlideID(_slideID).Shapes.Range(New String() {ogShape.Name, rightClip.Name}).Group.Name = ogShape.Name & ",Chevron right"
        ElseIf HasLeftClip = True And HasRightClip = True Then
            _pres.Slides.FindBySlideID(_slideID).Shapes.Range(New String() {ogShape.Name, leftClip.Name, rightClip.Name}).Group.Name = ogShape.Name & ",Chevron both"
        End If
    End Sub

    ''' <summary>
    ''' Names every old "Conn:" connector after its own shape ID and the IDs of the shapes at its
    ''' two ends, with Finish-to-start as the starting type.
    ''' </summary>
    Private Sub ConvertDependencyLinks()
        For Each shp As PowerPoint.Shape In _pres.Slides.FindBySlideID(_slideID).Shapes
            If shp.Name = "Conn:" Then
                Try
                    ' For example, connector 9 from shape 5 to shape 6 gives "BRASATEC Task
                    ' Shape,9,Dependency Link,5,6,Finish-to-start". A connector without both ends
                    ' raises an exception and is queued for deletion.
                    shp.Name = "BRASATEC Task Shape," & CStr(shp.Id) & ",Dependency Link," & shp.ConnectorFormat.BeginConnectedShape.Id & "," & shp.ConnectorFormat.EndConnectedShape.Id & ",Finish-to-start"
                Catch ex As Exception
                    AddShapeToDeleteIntoArray(shp)
                End Try

            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets each dependency link's type from the project link between the tasks at its two ends.
    ''' The files are handled in order, so a later file can override a type set from an earlier one.
    ''' </summary>
    Private Sub UpdateDependencyTypes()
        Dim shp As PowerPoint.Shape
        Dim i As Integer
        For i = 0 To _prjFiles.Length - 1
            For Each shp In _pres.Slides.FindBySlideID(_slideID).Shapes
                If Task.GetTaskShapeType(shp).ToLower = "dependency link" Then
                    ' Any exception while handling a link, such as an end that is not connected,
                    ' is ignored, and the link keeps its current type.
                    Try
                        Dim shpStart As PowerPoint.Shape = shp.ConnectorFormat.BeginConnectedShape
                        Dim shpEnd As PowerPoint.Shape = shp.ConnectorFormat.EndConnectedShape
                        ' Both ends must have the same project category, so both Unique IDs refer
                        ' to the same project.
                        If Task.GetTaskShapeMSPCategory(shpStart) = Task.GetTaskShapeMSPCategory(shpEnd) Then
                            Dim startUID As Integer = -1
                            Dim endUID As Integer = -1
                            Dim shpUIDs() As Integer = Task.GetTaskShapeMSPReferenceUIDs(shpStart)
                            ' -1 marks an end that does not have exactly one Unique ID. Such links
                            ' are skipped.
                            If shpUIDs.Length = 1 Then startUID = shpUIDs(0)
                            shpUIDs = Task.GetTaskShapeMSPReferenceUIDs(shpEnd)
                            If shpUIDs.Length = 1 Then endUID = shpUIDs(0)
                            If (startUID <> -1) And (endUID <> -1) Then
                                ' The project is opened again for each link and each file.
                                Dim prj As NetOffice.MSProjectApi.Project = MSPUtilities.SetProjectObject(_prjFiles(i))
                                If Not prj Is Nothing Then
                                    ' Only dependencies of the start task whose target is the end
                                    ' task's Unique ID can change the link type.
                                    For Each depn As NetOffice.MSProjectApi.TaskDependency In prj.Tasks.UniqueID(startUID).TaskDependencies
                                        If depn.To.UniqueID = endUID Then
                                            Select Case depn.Type
                                                Case PjTaskLinkType.pjFinishToStart
                                                    Dependencies.UpdateDependencyLinkType(shp, "Finish-to-start")
                                                Case PjTaskLinkType.pjStartToStart
                                                    Dependencies.UpdateDependencyLinkType(shp, "Start-to-start")
                                                Case PjTaskLinkType.pjFinishToFinish
                                                    Dependencies.UpdateDependencyLinkType(shp, "Finish-to-finish")
                                                Case PjTaskLinkType.pjStartToFinish
                                                    Dependencies.UpdateDependencyLinkType(shp, "Start-to-finish")
                                            End Select
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Adds the display-date setting and date format to the name of each editable task shape.
    ''' Values not listed below leave the name unchanged.
    ''' </summary>
    Public Sub AddDisplayDatesInShapeNames()
        For Each shp As PowerPoint.Shape In _pres.Slides.FindBySlideID(_slideID).Shapes
            If shp.Name.ToLower.Contains("brasatec task shape") Then
                If Task.TaskShapeIsEditable(shp) Then
                    Select Case Task.GetTaskDisplayDates(shp).ToLower
                        Case "start date right"
                            shp.Name = shp.Name & ",Display Dates:Start Date Right,Date Format:" & Task.GetTaskDisplayDateFormat(shp)
                        Case "finish date right"
                            shp.Name = shp.Name & ",Display Dates:Finish Date Right,Date Format:" & Task.GetTaskDisplayDateFormat(shp)
                        Case "start date left"
                            shp.Name = shp.Name & ",Display Dates:Start Date Left,Date Format:" & Task.GetTaskDisplayDateFormat(shp)
                        Case "finish date left"
                            shp.Name = shp.Name & ",Display Dates:Finish Date Left,Date Format:" & Task.GetTaskDisplayDateFormat(shp)
                        Case "start date left,finish date right"
                            ' The two positions are joined with ";" because "," already separates
                            ' the fields of the name.
                            shp.Name = shp.Name & ",Display Dates:Start Date Left;Finish Date Right,Date Format:" & Task.GetTaskDisplayDateFormat(shp)
                        Case "finish date left,start date right"
                            shp.Name = shp.Name & ",Display Dates:Finish Date Left;Start Date Right,Date Format:" & Task.GetTaskDisplayDateFormat(shp)
                    End Select
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds one shape to the deletion queue and ignores Nothing. It does not check for duplicates.
    ''' </summary>
    Private Sub AddShapeToDeleteIntoArray(shp As PowerPoint.Shape)
        Dim arrLength As Integer
        Try
            ' Reading Length on a Nothing queue throws, and the catch treats that as an empty
            ' queue.
            arrLength = _shpsToDelete.Length
        Catch ex As Exception
            arrLength = 0
        End Try
        If shp IsNot Nothing Then
            ReDim Preserve _shpsToDelete(arrLength)
            _shpsToDelete(arrLength) = shp
        End If
    End Sub

    ''' <summary>
    ''' Queues every old "Line:" and "TextFrame" shape still left, then deletes the whole queue.
    ''' Shapes are deleted after the scan, so the Shapes collection does not change while it is
    ''' enumerated.
    ''' </summary>
    Private Sub DeleteShapesMarkedForDeletion()
        Dim shp As PowerPoint.Shape
        For Each shp In _pres.Slides.FindBySlideID(_slideID).Shapes
            ' Array.IndexOf keeps a leftover line or text frame that is already queued from being
            ' added twice.
            If (shp.Name = "Line:" Or shp.Name = "TextFrame") AndAlso (_shpsToDelete Is Nothing OrElse Array.IndexOf(_shpsToDelete, shp) < 0) Then
                AddShapeToDeleteIntoArray(shp)
            End If
        Next
        If _shpsToDelete IsNot Nothing Then
            For i As Integer = 0 To UBound(_shpsToDelete)
                _shpsToDelete(i).Delete()
            Next
        End If
        ' Resets the queue so a later call starts empty.
        _shpsToDelete = Nothing
    End Sub

    ''' <summary>
    ''' Renames old legend shapes to "BRASATEC Legend Shape,&lt;id&gt;,&lt;legend
    ''' type&gt;,&lt;style&gt;". Names without a case here, such as LegendProgress: and
    ''' MatchIdLegend:, keep their names.
    ''' </summary>
    Public Sub ConvertLegendShapes()
        Dim shp As PowerPoint.Shape
        For Each shp In _pres.Slides.FindBySlideID(_slideID).Shapes
            Select Case shp.Name
                Case "LegendMS:"
                    shp.Name = "BRASATEC Legend Shape," & shp.Id & ",Milestone," & ShapeStyles.GetShapeType(shp)
                Case "TimeLineLegend:"
                    shp.Name = "BRASATEC Legend Shape," & shp.Id & ",Timeline," & ShapeStyles.GetShapeType(shp)
                Case "LegendSummary:"
                    shp.Name = "BRASATEC Legend Shape," & shp.Id & ",Summary," & ShapeStyles.GetShapeType(shp)
                Case "LegendTaskComplete:"
                    shp.Name = "BRASATEC Legend Shape," & shp.Id & ",Task Complete," & ShapeStyles.GetShapeType(shp)
                Case "LegendCmpMS:"
                    shp.Name = "BRASATEC Legend Shape," & shp.Id & ",Milestone Complete," & ShapeStyles.GetShapeType(shp)
                Case "LegendTask:"
                    shp.Name = "BRASATEC Legend Shape," & shp.Id & ",Task," & ShapeStyles.GetShapeType(shp)
                Case "LegendCustom:"
                    ' A custom legend uses its visible text as the legend type.
                    shp.Name = "BRASATEC Legend Shape," & shp.Id & "," & shp.TextFrame.TextRange.Text & "," & ShapeStyles.GetShapeType(shp)
                    Try
                        ' Any exception from registering the custom legend type is ignored, and
                        ' the shape keeps its new name.
                        Legend.CreateNewLegendType(shp.TextFrame.TextRange.Text)
                    Catch ex As Exception
                    End Try
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Returns True on the first shape whose whole name equals an entry of OldVersionShapeNames,
    ''' ignoring case under the current culture. A name such as "Start:3/1/2020" does not equal the
    ''' entry "Start:".
    ''' </summary>
    Public Shared Function OldVersionShapesExistOnSlide(Pres As PowerPoint.Presentation, SlideID As Integer) As Boolean
        Dim shp As PowerPoint.Shape
        OldVersionShapesExistOnSlide = False
        For Each shp In Pres.Slides.FindBySlideID(SlideID).Shapes
            If OldVersionShapeNames.Contains(shp.Name, StringComparer.CurrentCultureIgnoreCase) Then
                OldVersionShapesExistOnSlide = True
                Exit For
            End If
        Next
    End Function
#End Region

End Class
