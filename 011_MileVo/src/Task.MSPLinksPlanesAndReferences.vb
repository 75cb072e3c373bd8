' Reads and writes task metadata kept as comma-separated "key:value" segments, in a PowerPoint
' shape's AlternativeText (MSP UIDs, date fields, code, match, category and reference date fields)
' and in its Name (plane number and frozen flag). Each reader splits on commas, finds a segment by
' a case-insensitive substring match and takes the text after the key. Writers either append a new
' segment or replace one in place; Name edits are rebuilt through ResetTaskShapeName, which drops
' blanked segments. Reference task and milestone shapes are created next to an original shape
' through CreateTaskShape. Milestone references stack into up to three vertical slots and can be
' joined back by a dotted connector.
Option Explicit On
Option Strict On

Imports System.Drawing
Imports System.Windows.Media

Imports CyraVik.Common.Extensions
Imports CyraVik.Common.Framework

Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports FentaLin


Partial Public Class Task
#Region "Public Shared Functions & Subs"
    ''' <summary>
    ''' Always overwrites segment 0 with the UID list, whatever that segment held before. Example:
    ''' NewUIDs {"4","9"} with AlternativeText "old,MSP CF:x" gives "msp uids:4;9,MSP CF:x". If
    ''' anything in the Try throws, the whole AlternativeText is replaced by the UID segment alone,
    ''' and every other segment is lost.
    ''' </summary>
    Public Shared Sub UpdateTaskShapeMSPReferenceUIDs(TaskShape As PowerPoint.Shape, NewUIDs() As String)
        Dim AltTextSplit() As String = Split(TaskShape.AlternativeText, ",")
        Try
            AltTextSplit(0) = "msp uids:" & Join(NewUIDs, ";")
            TaskShape.AlternativeText = Join(AltTextSplit, ",")
        Catch ex As Exception
            TaskShape.AlternativeText = "msp uids:" & Join(NewUIDs, ";")
        End Try
    End Sub

    ''' <summary>
    ''' Defaults to "Start" or "Finish" when no date-field segment exists or it is blank. "msp dfs:"
    ''' is 8 characters, so Mid starts at 9 and takes the rest. Example: "MSP DFs:Baseline
    ''' Start/Finish" gives "Baseline Start" for the start field and "Finish" for the finish field.
    ''' A single value with no slash is returned for both.
    ''' </summary>
    Public Shared Function GetTaskShapeMSPDateField(TaskShape As PowerPoint.Shape, GetStartField As Boolean) As String
        Dim AltTextSplit() As String
        Dim n As Integer
        Dim DateField As String
        Dim MSPDateFieldStr As String
        If GetStartField Then
            DateField = "Start"
        Else
            DateField = "Finish"
        End If
        AltTextSplit = Split(TaskShape.AlternativeText, ",")
        If Enumerable.Any(AltTextSplit) Then
            ' The loop never exits early, so when several date-field segments exist the last
            ' non-blank one decides the result.
            For n = 0 To UBound(AltTextSplit)
                If AltTextSplit(n).ToLower.Contains("msp dfs:") Then
                    Dim DFStart As Integer = "msp dfs:".Length
                    MSPDateFieldStr = Mid(AltTextSplit(n), DFStart + 1, AltTextSplit(n).Length - DFStart)
                    If Not String.IsNullOrWhiteSpace(MSPDateFieldStr) Then
                        Dim strArr() = Split(MSPDateFieldStr, "/")
                        If GetStartField Then
                            DateField = Enumerable.FirstOrDefault(strArr)
                        Else
                            DateField = Enumerable.LastOrDefault(strArr)
                        End If
                    End If
                End If
            Next n
        End If
        Return DateField
    End Function

    ''' <summary>
    ''' Returns the raw "start/finish" pair that GetTaskShapeMSPDateField splits. Milestone types
    ''' default to a lone "Finish" because they carry only one date. Any non-blank stored value
    ''' replaces the default.
    ''' </summary>
    Public Shared Function GetTaskShapeMSPDateFields(TaskShape As PowerPoint.Shape) As String
        Dim AltTextSplit() As String
        Dim n As Integer
        Dim DateFields As String

        If Task.IsTaskTypeAMilestoneType(TaskShape) Then
            DateFields = "Finish"
        Else
            DateFields = "Start/Finish"
        End If
        AltTextSplit = Split(TaskShape.AlternativeText, ",")
        If Enumerable.Any(AltTextSplit) Then
            For n = 0 To UBound(AltTextSplit)
                If AltTextSplit(n).ToLower.Contains("msp dfs:") Then
                    Dim DFStart As Integer = "msp dfs:".Length
                    Dim tempStr As String = Mid(AltTextSplit(n), DFStart + 1, AltTextSplit(n).Length - DFStart)
                    If Not String.IsNullOrWhiteSpace(tempStr) Then
                        DateFields = tempStr
                    End If
                End If
            Next n
        End If
        Return DateFields
    End Function

    ''' <summary>
    ''' Adding the segment first guarantees the loop below has something to replace. Without it, a
    ''' shape with no date-field segment would keep none and the new value would be silently
    ''' dropped.
    ''' </summary>
    Public Shared Sub UpdateTaskShapeDateFields(TaskShape As PowerPoint.Shape, NewDateFields As String)
        AddDateFieldsToTaskShapeAltText(TaskShape)
        Dim AltTextSplit() As String = Split(TaskShape.AlternativeText, ",")
        If Enumerable.Any(AltTextSplit) Then
            For n = 0 To UBound(AltTextSplit)
                If AltTextSplit(n).ToLower.Contains("msp dfs:") Then
                    ' The key is written in lower case here but in mixed case by
                    ' AddDateFieldsToTaskShapeAltText. Every reader lowercases before matching, so
                    ' both forms are found. Every matching segment is overwritten, not only the
                    ' first.
                    AltTextSplit(n) = String.Format("msp dfs:{0}", NewDateFields)
                End If
            Next
            TaskShape.AlternativeText = Join(AltTextSplit, ",")
        End If
    End Sub

    ''' <summary>
    ''' Appends the default date-field segment only when none exists, so repeated calls are
    ''' harmless. The leading comma makes the value a separate segment when the text is split later.
    ''' </summary>
    Public Shared Sub AddDateFieldsToTaskShapeAltText(TaskShape As PowerPoint.Shape)
        If Not TaskShape.AlternativeText.ToLower.Contains("msp dfs:") Then
            Dim DateFields As String = ",MSP DFs:"
            If Task.IsTaskTypeAMilestoneType(TaskShape) Then
                DateFields &= "Finish"
            Else
                DateFields &= "Start/Finish"
            End If
            TaskShape.AlternativeText &= DateFields
        End If
    End Sub

    ''' <summary>
    ''' "msp cf:" is 7 characters, so Mid from position 8 for Length-7 characters yields everything
    ''' after the key. Returns "" when the key is absent, and the last match wins when several
    ''' exist.
    ''' </summary>
    Public Shared Function GetTaskShapeMSPCodeField(TaskShape As PowerPoint.Shape) As String
        Dim AltTextSplit() As String
        Dim n As Integer
        Dim CodeField As String = ""
        AltTextSplit = Split(TaskShape.AlternativeText, ",")
        For n = 0 To UBound(AltTextSplit)
            If AltTextSplit(n).ToLower.Contains("msp cf:") Then
                'get that text but starting with position 8 to the end of the string
                CodeField = Mid(AltTextSplit(n), 8, AltTextSplit(n).Length - 7)
            End If
        Next
        Return CodeField
    End Function

    ''' <summary>
    ''' Only the first matching segment is replaced. If no code-field segment exists, the text is
    ''' split and joined back unchanged, so this never adds one.
    ''' </summary>
    Public Shared Sub UpdateTaskShapeMSPCodeField(TaskShape As PowerPoint.Shape, newCodeField As String)
        Dim AltTextSplit() As String
        Dim n As Integer
        AltTextSplit = Split(TaskShape.AlternativeText, ",")
        For n = 0 To UBound(AltTextSplit)
            If AltTextSplit(n).ToLower.Contains("msp cf:") Then
                AltTextSplit(n) = "MSP CF:" & newCodeField
                Exit For
            End If
        Next
        TaskShape.AlternativeText = Join(AltTextSplit, ",")
    End Sub

    ''' <summary>
    ''' Same slicing as the code field: "msp mf:" is 7 characters, and the text after it is
    ''' returned. Returns "" when the key is absent.
    ''' </summary>
    Public Shared Function GetTaskShapeMSPMatchField(TaskShape As PowerPoint.Shape) As String
        Dim AltTextSplit() As String
        Dim n As Integer
        Dim MatchField As String = ""
        AltTextSplit = Split(TaskShape.AlternativeText, ",")
        For n = 0 To UBound(AltTextSplit)
            If AltTextSplit(n).ToLower.Contains("msp mf:") Then
                'get that text but starting with position 8 to the end of the string
                MatchField = Mid(AltTextSplit(n), 8, AltTextSplit(n).Length - 7)
            End If
        Next
        Return MatchField
    End Function

    ''' <summary>
    ''' Reads the shape's Name, not its AlternativeText, and returns -1 when there is no "plane:"
    ''' segment. Mid from 7 skips the 6-character key, so "Plane:3" gives 3. CInt throws if the
    ''' remainder is not numeric.
    ''' </summary>
    Public Shared Function GetShapePlaneNumber(TaskShape As PowerPoint.Shape) As Integer
        Dim nameSplit() As String
        Dim n As Integer
        Dim PlaneNum As Integer = -1
        nameSplit = Split(TaskShape.Name, ",")
        For n = 0 To UBound(nameSplit)
            If nameSplit(n).ToLower.Contains("plane:") Then
                PlaneNum = CInt(Mid(nameSplit(n), 7))
            End If
        Next
        Return PlaneNum
    End Function

    ''' <summary>
    ''' Appends a new segment without looking for an existing one. GetShapePlaneNumber reads the
    ''' last "plane:" segment, and UpdateShapePlaneNumber edits only the first.
    ''' </summary>
    Public Shared Sub SetShapePlaneNumber(TaskShape As PowerPoint.Shape, PlaneNum As Integer)
        If TaskShape IsNot Nothing Then
            TaskShape.Name &= ",Plane:" & PlaneNum.ToString
        End If
    End Sub

    ''' <summary>
    ''' A positive number rewrites the first "plane:" segment. Zero or a negative number blanks it,
    ''' and ResetTaskShapeName then leaves it out. Example: "Task A,Plane:2,Frozen:False" with -1
    ''' becomes "Task A,Frozen:False". Any exception leaves the name as it was at the point of
    ''' failure.
    ''' </summary>
    Public Shared Sub UpdateShapePlaneNumber(TaskShape As PowerPoint.Shape, PlaneNum As Integer)
        Try
            Dim nameSplit() As String = Split(TaskShape.Name, ",")
            For n = 0 To UBound(nameSplit)
                If nameSplit(n).ToLower.Contains("plane:") Then
                    If PlaneNum > 0 Then
                        nameSplit(n) = "Plane:" & PlaneNum
                    Else
                        nameSplit(n) = ""
                    End If
                    Exit For
                End If
            Next
            Task.ResetTaskShapeName(TaskShape, nameSplit)
        Catch ex As Exception
            'DON'T DO ANYTHING
        End Try
    End Sub

    ''' <summary>
    ''' Boolean.Parse accepts "True"/"False" in any letter case and throws on anything else, for
    ''' example trailing spaces. Mid from 8 skips the 7-character "frozen:" key. A missing segment
    ''' or a Nothing shape gives False.
    ''' </summary>
    Public Shared Function GetFrozenState(taskShape As PowerPoint.Shape) As Boolean
        Dim isFrozen As Boolean = False
        If taskShape IsNot Nothing Then
            Dim shpPropSplit() = Split(taskShape.Name, ",")
            For i As Integer = 0 To UBound(shpPropSplit)
                If shpPropSplit(i).ToLower.Contains("frozen:") Then
                    isFrozen = Boolean.Parse((Mid(shpPropSplit(i), 8)))
                End If
            Next
        End If
        Return isFrozen
    End Function

    ''' <summary>
    ''' Freezing strips the plane number from the shape and its first group item. Unfreezing does
    ''' not restore it. The frozen flag is then set on the shape and, through the recursion at the
    ''' end, on each nested first group item down the chain.
    ''' </summary>
    Public Shared Sub SetFrozenState(taskShape As PowerPoint.Shape, frozen As Boolean)
        If taskShape IsNot Nothing Then
            If frozen Then
                ' Remove the plane number
                UpdateShapePlaneNumber(taskShape, -1)
                If taskShape.HasGroupedItems Then
                    UpdateShapePlaneNumber(taskShape.GroupItems(1), -1)
                End If
            End If
            'Does frozen already exist?
            If taskShape.Name.ToLower.Contains("frozen:") Then
                'replace the old value with the new
                Dim shpPropSplit() = Split(taskShape.Name, ",")
                If Enumerable.Any(shpPropSplit) Then
                    For i As Integer = 0 To UBound(shpPropSplit)
                        If shpPropSplit(i).ToLower.Contains("frozen:") Then
                            shpPropSplit(i) = "Frozen:" & frozen.ToString
                        End If
                    Next
                    ResetTaskShapeName(taskShape, shpPropSplit)
                End If
            Else
                'Add frozen value to shape's name
                taskShape.Name &= ",Frozen:" & frozen.ToString
            End If
            If taskShape.HasGroupedItems Then
                SetFrozenState(taskShape.GroupItems(1), frozen)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the Name from segments. Segment 0 is always kept, even when empty, while later
    ''' empty strings are skipped. The trailing comma is then trimmed. Example: {"Task
    ''' A","","Frozen:True"} becomes "Task A,Frozen:True".
    ''' </summary>
    Private Shared Sub ResetTaskShapeName(taskShape As PowerPoint.Shape, shpProps() As String)
        For i As Integer = 0 To UBound(shpProps)
            If i = 0 Then
                taskShape.Name = shpProps(i) & ","
            ElseIf shpProps(i) <> "" Then
                taskShape.Name &= shpProps(i) & ","
            End If
        Next
        taskShape.Name = Left(taskShape.Name, taskShape.Name.Length - 1)
    End Sub

    ''' <summary>
    ''' Collects the distinct plane numbers of the slide's main task shapes, in the order they are
    ''' first met, and skips shapes without a plane (-1). Example: planes 2, -1, 2, 5 give {2, 5}.
    ''' Returns Nothing, not an empty array, when no shape has a plane.
    ''' </summary>
    Public Shared Function GetAllShapePlaneNumbers(Pres As PowerPoint.Presentation, SlideID As Integer) As Integer()
        Dim TaskShapes() As PowerPoint.Shape = GetOnlyMainTaskShapeArray(Pres, SlideID)
        Dim SlidePlaneNumbers() As Integer = Nothing
        Dim PlaneNum As Integer
        Dim nextIndex As Integer = 0
        If TaskShapes IsNot Nothing Then
            For n = 0 To UBound(TaskShapes)
                PlaneNum = Task.GetShapePlaneNumber(TaskShapes(n))
                If PlaneNum <> -1 Then
                    If SlidePlaneNumbers IsNot Nothing Then
                        If Not SlidePlaneNumbers.Contains(PlaneNum) Then
                            ' The array grows by one element per new number. nextIndex always
                            ' equals the current count, so it is the index of the next free slot.
                            ReDim Preserve SlidePlaneNumbers(nextIndex)
                            SlidePlaneNumbers(nextIndex) = PlaneNum
                            nextIndex += 1
                        End If
                    Else
                        ReDim Preserve SlidePlaneNumbers(0)
                        SlidePlaneNumbers(0) = PlaneNum
                        nextIndex += 1
                    End If
                End If
            Next n
        End If
        Return SlidePlaneNumbers
    End Function

    ''' <summary>
    ''' Returns True as soon as any main task shape on the slide has a "msp cat:" segment. The inner
    ''' Exit For only leaves the segment loop, so the outer check is needed to stop scanning further
    ''' shapes.
    ''' </summary>
    Public Shared Function TaskShapesHaveCategories(Pres As PowerPoint.Presentation, SlideID As Integer) As Boolean
        Dim TaskShapes() As PowerPoint.Shape = GetOnlyMainTaskShapeArray(Pres, SlideID)
        Dim hasCategories As Boolean = False
        If TaskShapes IsNot Nothing Then
            Dim shpPropSplit() As String
            For i As Integer = 0 To UBound(TaskShapes)
                shpPropSplit = Split(TaskShapes(i).AlternativeText, ",")
                For j As Integer = 0 To UBound(shpPropSplit)
                    If shpPropSplit(j).ToLower.Contains("msp cat:") Then
                        hasCategories = True
                        Exit For
                    End If
                Next
                If hasCategories Then
                    Exit For
                End If
            Next
        End If
        Return hasCategories
    End Function

    ''' <summary>
    ''' "msp cat:" is 8 characters, so Mid from 9 with no length returns the rest of the segment.
    ''' Returns "" when absent.
    ''' </summary>
    Public Shared Function GetTaskShapeMSPCategory(TaskShape As PowerPoint.Shape) As String
        Dim AltTextSplit() As String
        Dim n As Integer
        Dim Category As String = ""
        AltTextSplit = Split(TaskShape.AlternativeText, ",")
        For n = 0 To UBound(AltTextSplit)
            If AltTextSplit(n).ToLower.Contains("msp cat:") Then
                'get that text but starting with position 9 to the end of the string
                Category = Mid(AltTextSplit(n), 9)
            End If
        Next
        Return Category
    End Function

    ''' <summary>
    ''' Reference shapes carry separate keys. "msp sf:" holds the start field and is 7 characters,
    ''' so the value starts at position 8.
    ''' </summary>
    Public Shared Function GetRefTaskShapeMSPStartField(RefTaskShape As PowerPoint.Shape) As String
        Dim AltTextSplit() As String
        Dim n As Integer
        Dim StartField As String = ""
        AltTextSplit = Split(RefTaskShape.AlternativeText, ",")
        For n = 0 To UBound(AltTextSplit)
            If AltTextSplit(n).ToLower.Contains("msp sf:") Then
                'get that text but starting with position 8 to the end of the string
                StartField = Mid(AltTextSplit(n), 8, AltTextSplit(n).Length - 7)
            End If
        Next
        Return StartField
    End Function

    ''' <summary>
    ''' Mirrors GetRefTaskShapeMSPStartField for the "msp ff:" finish-field key, returning "" when
    ''' absent.
    ''' </summary>
    Public Shared Function GetRefTaskShapeMSPFinishField(RefTaskShape As PowerPoint.Shape) As String
        Dim AltTextSplit() As String
        Dim n As Integer
        Dim FinishField As String = ""
        AltTextSplit = Split(RefTaskShape.AlternativeText, ",")
        For n = 0 To UBound(AltTextSplit)
            If AltTextSplit(n).ToLower.Contains("msp ff:") Then
                'get that text but starting with position 8 to the end of the string
                FinishField = Mid(AltTextSplit(n), 8, AltTextSplit(n).Length - 7)
            End If
        Next
        Return FinishField
    End Function

    ''' <summary>
    ''' "msp df:" (singular) does not match the "msp dfs:" segment used on ordinary task shapes,
    ''' because the character after "df" there is "s", not ":". The two keys therefore never
    ''' collide.
    ''' </summary>
    Public Shared Function GetRefMSShapeMSPDateField(RefMSShape As PowerPoint.Shape) As String
        Dim AltTextSplit() As String
        Dim n As Integer
        Dim DateField As String = ""
        AltTextSplit = Split(RefMSShape.AlternativeText, ",")
        For n = 0 To UBound(AltTextSplit)
            If AltTextSplit(n).ToLower.Contains("msp df:") Then
                'get that text but starting with position 8 to the end of the string
                DateField = Mid(AltTextSplit(n), 8, AltTextSplit(n).Length - 7)
            End If
        Next
        Return DateField
    End Function

    ''' <summary>
    ''' Follows GroupItems(1) repeatedly, so in nested groups the first item at each level leads to
    ''' the main shape. An ungrouped shape is returned as is.
    ''' </summary>
    Public Shared Function GetGroupedTaskMainShape(GroupedTaskShape As PowerPoint.Shape) As PowerPoint.Shape
        Dim MainShape As PowerPoint.Shape = GroupedTaskShape
        Do While MainShape.HasGroupedItems
            MainShape = MainShape.GroupItems(1)
        Loop
        Return MainShape
    End Function
    ''' <summary>
    ''' Items named with "- left" or "- right" are made square (width set to height) and centred on
    ''' the main shape's left or right edge. Example: main Left 100 and Width 50 with a cap 10 high
    ''' gives Left 95 for the left cap and 145 for the right cap. Errors, including calling this on
    ''' an ungrouped shape, are ignored.
    ''' </summary>
    Public Shared Sub ResetOuterShapesLeftPostions(GroupedTaskShape As PowerPoint.Shape)
        Dim shp As PowerPoint.Shape
        Dim MainShape As PowerPoint.Shape = Task.GetGroupedTaskMainShape(GroupedTaskShape)
        Try
            For Each shp In GroupedTaskShape.GroupItems
                If shp.Name.ToLower.Contains("- left") Then
                    shp.Width = shp.Height
                    shp.Left = MainShape.Left - (shp.Height / 2)
                ElseIf shp.Name.ToLower.Contains("- right") Then
                    shp.Width = shp.Height
                    shp.Left = MainShape.Left + MainShape.Width - (shp.Height / 2)
                End If
            Next
        Catch ex As Exception
            'DO NOTHING
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing unless the dates form a valid range. A Date compared with Nothing is
    ''' compared with its default, 1 Jan 0001, which equals Date.MinValue, so an unset start is
    ''' rejected. The height passed is the original's height scaled by the percentage and divided by
    ''' 72, the number of points in an inch.
    ''' </summary>
    Public Shared Function CreateReferenceTaskShape(OGTask As PowerPoint.Shape, refTaskType As TaskReferenceType, RefStart As Date, RefFinish As Date, RefText As String, RefTextAlignment As String, RelativeSizeToOGTaskPct As Integer,
                                         RefTaskStyles As ShapeStyles, Optional FillRGB As Integer = -1) As PowerPoint.Shape
        Dim refTaskShape As PowerPoint.Shape = Nothing
        If RefStart <= RefFinish And RefStart <> Nothing And RefFinish <> Date.MaxValue And RefFinish <> Date.MinValue Then
            refTaskShape = Task.CreateTaskShape(ShapeUtilities.GetShapePresentation(OGTask), ShapeUtilities.GetShapeSlideID(OGTask), "Task", RefStart, RefFinish, RefText, 0, OGTask.Height * (RelativeSizeToOGTaskPct / 100) / 72, RefTaskStyles, False)
            ' Bottom-aligns the reference with the original. Example: original Top 100 and Height
            ' 40 with a 20-point reference gives Top 120.
            refTaskShape.Top = OGTask.Top + OGTask.Height - refTaskShape.Height
            If FillRGB <> -1 Then
                refTaskShape.Fill.ForeColor.RGB = FillRGB
            End If
            ' The reference text is two points smaller than the original's, but only when that
            ' stays above zero; otherwise the created size is kept.
            If (OGTask.TextFrame.TextRange.Font.Size - 2) > 0 Then
                refTaskShape.TextFrame.TextRange.Font.Size = OGTask.TextFrame.TextRange.Font.Size - 2
            End If
            ' The Name links the reference to its owner through the Id of the grouped task's main
            ' shape, followed by the type label, style and the two dates as text.
            refTaskShape.Name = "BRASATEC Task Shape," & CStr(Task.GetGroupedTaskMainShape(OGTask).Id) & "," & refTaskType.ToString & " Reference Task," & RefTaskStyles.ShapeStyle & "," & CStr(RefStart) & "," & CStr(RefFinish)
            TextTools.SetTextAlignment(RefTextAlignment, refTaskShape)
        End If
        Return refTaskShape
    End Function

    ''' <summary>
    ''' Milestone references occupy slots: 1 bottom-aligned, 2 top-aligned, 3 vertically centred on
    ''' the original. Existing reference shapes, not counting connectors, decide which free slot the
    ''' new one takes. Returns Nothing when RefDate is MinValue or MaxValue.
    ''' </summary>
    Public Shared Function CreateReferenceMilestone(OGMilestone As PowerPoint.Shape, refMSType As TaskReferenceType, RefDate As Date, RefText As String, RefTextAlignment As String, RelativeSizeToOGMilestonePct As Integer, RefMSStyles As ShapeStyles, Optional FillRGB As Integer = -1, Optional HasConnector As Boolean = False) As PowerPoint.Shape
        Dim refMSShape As PowerPoint.Shape = Nothing
        Dim RefSizeHt As Double = OGMilestone.Height * (RelativeSizeToOGMilestonePct / 100)
        Dim OGTaskRefShapes As IEnumerable(Of PowerPoint.Shape)
        Dim taskRefShpCnt As Integer
        Dim taskRefShpPos As Integer
        If RefDate <> Date.MinValue And RefDate <> Date.MaxValue Then
            Try
                OGTaskRefShapes = GetTaskReferenceShapes(OGMilestone).Where(Function(shp) Task.GetTaskShapeType(shp) <> "Reference Connector").Select(Function(shp) shp)
                taskRefShpCnt = OGTaskRefShapes.Count
                Select Case taskRefShpCnt
                    Case 0
                        taskRefShpPos = 1
                    Case 1
                        ' Positions are rounded to two decimals so floating-point drift does not
                        ' hide a match. One existing reference already at the bottom pushes the
                        ' new one to the top; otherwise it goes to the bottom.
                        If Math.Round(OGTaskRefShapes.FirstOrDefault.Top, 2) = Math.Round(OGMilestone.Top + OGMilestone.Height - RefSizeHt, 2) Then
                            taskRefShpPos = 2
                        Else
                            taskRefShpPos = 1
                        End If
                    ' With two existing references the first free slot is chosen, checking bottom,
                    ' then top, then middle. If all three positions test as occupied, the slot
                    ' stays 3.
                    Case 2
                        taskRefShpPos = 3
                        Dim hasTopRef As Boolean = False
                        Dim hasMidRef As Boolean = False
                        Dim hasBotRef As Boolean = False
                        For Each shp In OGTaskRefShapes
                            If Math.Round(shp.Top, 2) = Math.Round(OGMilestone.Top, 2) Then
                                hasTopRef = True
                            End If
                            If Math.Round(shp.Top, 2) = Math.Round(OGMilestone.Top + (OGMilestone.Height / 2) - (RefSizeHt / 2), 2) Then
                                hasMidRef = True
                            End If
                            If Math.Round(shp.Top, 2) = Math.Round(OGMilestone.Top + OGMilestone.Height - RefSizeHt, 2) Then
                                hasBotRef = True
                            End If
                        Next
                        If Not hasBotRef Then
                            taskRefShpPos = 1
                        ElseIf Not hasTopRef Then
                            taskRefShpPos = 2
                        ElseIf Not hasMidRef Then
                            taskRefShpPos = 3
                        Else
                            'This should never happen as only 3 reference milestones are allowed per shape
                        End If
                End Select
            Catch ex As Exception
                ' Any failure while inspecting existing references falls back to the bottom slot.
                taskRefShpPos = 1
            End Try
            refMSShape = Task.CreateTaskShape(ShapeUtilities.GetShapePresentation(OGMilestone), ShapeUtilities.GetShapeSlideID(OGMilestone), "Milestone", RefDate, RefDate, RefText, 0, RefSizeHt / 72, RefMSStyles, False)
            ' With three or more existing references no Case above sets a slot, so taskRefShpPos
            ' stays 0. No branch here matches, and the shape keeps the Top that CreateTaskShape
            ' gave it.
            Select Case taskRefShpPos
                Case 1
                    refMSShape.Top = OGMilestone.Top + OGMilestone.Height - refMSShape.Height
                Case 2
                    refMSShape.Top = OGMilestone.Top
                Case 3
                    refMSShape.Top = OGMilestone.Top + (OGMilestone.Height / 2) - (refMSShape.Height / 2)
            End Select
            TextTools.SetTextAlignment(RefTextAlignment, refMSShape)
            If FillRGB <> -1 Then
                refMSShape.Fill.ForeColor.RGB = FillRGB
            End If
            If HasConnector Then
                ' The connector is created at zero size and then glued to both shapes, so its
                ' geometry comes entirely from the connection sites. The begin end sits on the
                ' reference and the end sits on the original.
                Dim refMSShapeConn As PowerPoint.Shape = OGMilestone.Presentation.Slides.FindBySlideID(OGMilestone.SlideID).Shapes.AddConnector(Microsoft.Office.Core.MsoConnectorType.msoConnectorStraight, 0, 0, 0, 0)
                refMSShapeConn.ConnectorFormat.BeginConnect(refMSShape, GetReferenceConnectorConnectionSite(refMSShape, OGMilestone, taskRefShpPos))
                refMSShapeConn.ConnectorFormat.EndConnect(OGMilestone, GetReferenceConnectorConnectionSite(OGMilestone, refMSShape, taskRefShpPos))
                refMSShapeConn.Line.ForeColor.RGB = 0
                refMSShapeConn.Line.Weight = 1.5
                refMSShapeConn.Line.DashStyle = Microsoft.Office.Core.MsoLineDashStyle.msoLineRoundDot
                ' The "Reference Connector" type text in this Name is the same text that the slot
                ' count above filters out. The trailing Id records which reference the connector
                ' serves.
                refMSShapeConn.Name = "BRASATEC Task Shape," & CStr(OGMilestone.Id) & ",Reference Connector," & CStr(refMSShape.Id)
                ' In auto mode the two labels are set on opposite sides. When the original lies to
                ' the right of the reference, the reference text goes left and the original's text
                ' goes right, and the reverse otherwise.
                If RefTextAlignment.ToLower = "auto" Then
                    If OGMilestone.Left > refMSShape.Left Then
                        TextTools.SetTextAlignment("Left", refMSShape)
                        TextTools.SetTextAlignment("Right", OGMilestone)
                    Else
                        TextTools.SetTextAlignment("Right", refMSShape)
                        TextTools.SetTextAlignment("Left", OGMilestone)
                    End If
                End If
            End If
            If (OGMilestone.TextFrame.TextRange.Font.Size - 2) > 0 Then
                refMSShape.TextFrame.TextRange.Font.Size = OGMilestone.TextFrame.TextRange.Font.Size - 2
            End If
            ' Unlike the reference task, the owner Id here is the original milestone's own Id, not
            ' a grouped main shape's. RefDate is written twice so the Name has both a start and a
            ' finish segment.
            refMSShape.Name = "BRASATEC Task Shape," & CStr(OGMilestone.Id) & "," & refMSType.ToString & " Reference Milestone," & RefMSStyles.ShapeStyle & "," & CStr(RefDate) & "," & CStr(RefDate)
        End If
        Return refMSShape
    End Function

    ''' <summary>
    ''' Picks a connection site index from the focus shape's AutoShape type, the slot number and
    ''' whether the focus shape lies left of the other shape. Both ends of one connector are
    ''' computed with the same slot but opposite isLeft values. A slot outside 1–3 returns 0.
    ''' </summary>
    Private Shared Function GetReferenceConnectorConnectionSite(focusShape As PowerPoint.Shape, relativeShape As PowerPoint.Shape, refNum As Integer) As Integer
        Dim connSite As Integer
        Dim isLeft As Boolean
        If focusShape.Left < relativeShape.Left Then isLeft = True
        Select Case focusShape.AutoShapeType
            Case Microsoft.Office.Core.MsoAutoShapeType.msoShapeIsoscelesTriangle
                Select Case refNum
                    Case 1
                        If isLeft = True Then
                            connSite = 5
                        Else
                            connSite = 3
                        End If
                    Case 2
                        connSite = 1
                    Case 3
                        If isLeft = True Then
                            connSite = 6
                        Else
                            connSite = 2
                        End If
                End Select
            Case Microsoft.Office.Core.MsoAutoShapeType.msoShapeOval
                Select Case refNum
                    Case 1
                        connSite = 5
                    Case 2
                        connSite = 1
                    Case 3
                        If isLeft = True Then
                            connSite = 7
                        Else
                            connSite = 3
                        End If
                End Select
            Case Microsoft.Office.Core.MsoAutoShapeType.msoShape5pointStar
                Select Case refNum
                    Case 1
                        If isLeft = True Then
                            connSite = 4
                        Else
                            connSite = 3
                        End If
                    Case 2
                        connSite = 1
                    Case 3
                        If isLeft = True Then
                            connSite = 5
                        Else
                            connSite = 2
                        End If
                End Select
            ' Every other AutoShape type, including rectangles, uses this default mapping of slot
            ' and side to site index.
            Case Else
                Select Case refNum
                    Case 1
                        connSite = 3
                    Case 2
                        connSite = 1
                    Case 3
                        If isLeft = True Then
                            connSite = 4
                        Else
                            connSite = 2
                        End If
                End Select
        End Select
        Return connSite
    End Function

#End Region

End Class
