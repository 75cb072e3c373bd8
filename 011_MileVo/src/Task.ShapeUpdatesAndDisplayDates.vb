Imports System.Windows.Documents
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Project
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Interop.Word
Imports stdole
Imports System.Math
Imports MileVo.Mapping
Imports Microsoft.Office.Interop.Excel

Partial Public Class Task

#Region " Task Shape Functions "

    Public Shared Function GetTaskShapeByID(Pres As PowerPoint.Presentation, SlideID As Integer, TaskShapeID As Integer) As PowerPoint.Shape

        Dim Shp As PowerPoint.Shape
        GetTaskShapeByID = Nothing

        ' FindBySlideID throws when the slide is not in Pres.
        For Each Shp In Pres.Slides.FindBySlideID(SlideID).Shapes
            If Shp.Name.ToLower.Contains("brasatec task shape") Then
                If TaskShapeIsNotATask(Shp) = False Then
                    ' The match is against the PowerPoint Id of the group's main shape, not the ID
                    ' element in the name. The first match wins, and Nothing is returned when none
                    ' matches.
                    If GetGroupedTaskMainShape(Shp).Id = TaskShapeID Then
                        GetTaskShapeByID = Shp
                        Exit For
                    End If
                End If
            End If
        Next

    End Function

    Public Shared Function TaskShapeHasProgressBar(TaskShape As PowerPoint.Shape) As Boolean

        'return false for non-gantt tasks
        If TaskShapeIsNotATask(TaskShape) Then Return False

        If ProgressBar.GetTaskProgressBarShape(TaskShape) IsNot Nothing Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Name layout used by these updates: element 0 the tag, 1 the ID, 2 the type, 3 the style, 4
    ''' the start, 5 the finish, then optional tagged elements. The Date is stored as text converted
    ''' with the current culture.
    ''' </summary>
    Public Shared Sub UpdateTaskShapeStartDate(ByVal TaskShape As PowerPoint.Shape, ByVal newStart As Date)
        Dim intCount As Integer
        Dim aryTaskName() As String
        Dim i As Integer

        ' Two passes: the first renames the shape passed in, the second renames the main shape of
        ' its group. Exceptions are swallowed per pass, so if the first pass fails before the
        ' reassignment, the second pass works on the same shape again.
        For intCount = 0 To 1 'perform this step once for the task group and once for the task shape...

            Try

                'Store the name of the task group shape in an array
                aryTaskName = Split(TaskShape.Name, ",")

                'Modify the start date element
                aryTaskName(4) = newStart

                'Update the task name with the modified array values
                For i = 0 To UBound(aryTaskName)
                    ' Building the name element by element gives the same text as
                    ' Join(aryTaskName, ","), but it sets Name on the shape at every step.
                    If i = 0 Then
                        TaskShape.Name = aryTaskName(i) & ","
                    Else
                        TaskShape.Name = TaskShape.Name & aryTaskName(i) & ","
                    End If
                Next i

                'Remove the final trailing , character from the task group shape name
                TaskShape.Name = Left(TaskShape.Name, TaskShape.Name.Length - 1)

                If intCount = 0 Then

                    TaskShape = GetGroupedTaskMainShape(TaskShape)

                End If

            Catch ex As Exception

            End Try

        Next 'go back and update the bar name for the task shape...

    End Sub

    ''' <summary>
    ''' Same two-pass rewrite as the start date, on element 5.
    ''' </summary>
    Public Shared Sub UpdateTaskShapeFinishDate(ByVal TaskShape As PowerPoint.Shape, ByVal newFinish As Date)
        Dim intCount As Integer
        Dim aryTaskName() As String
        Dim i As Integer

        For intCount = 0 To 1 'perform this step once for the task group and once for the task shape...

            Try

                'Store the name of the task group shape in an array
                aryTaskName = Split(TaskShape.Name, ",")

                'Modify the finish date element
                aryTaskName(5) = newFinish

                'Update the task name with the modified array values
                For i = 0 To UBound(aryTaskName)
                    If i = 0 Then
                        TaskShape.Name = aryTaskName(i) & ","
                    Else
                        TaskShape.Name = TaskShape.Name & aryTaskName(i) & ","
                    End If
                Next i

                'Remove the final trailing , character from the task group shape name
                TaskShape.Name = Left(TaskShape.Name, TaskShape.Name.Length - 1)

                If intCount = 0 Then

                    TaskShape = GetGroupedTaskMainShape(TaskShape)

                End If

            Catch ex As Exception

            End Try

        Next 'go back and update the bar name for the task shape...

    End Sub

    ''' <summary>
    ''' Same two-pass rewrite, on element 3.
    ''' </summary>
    Public Shared Sub UpdateTaskShapeStyle(ByVal TaskShape As PowerPoint.Shape, ByVal Style As String)
        Dim intCount As Integer
        Dim aryTaskName() As String
        Dim i As Integer

        For intCount = 0 To 1 'perform this step once for the task group and once for the task shape...

            Try

                'Store the name of the task group shape in an array
                aryTaskName = Split(TaskShape.Name, ",")

                'Modify the style element
                aryTaskName(3) = Style

                'Update the task name with the modified array values
                For i = 0 To UBound(aryTaskName)
                    If i = 0 Then
                        TaskShape.Name = aryTaskName(i) & ","
                    Else
                        TaskShape.Name = TaskShape.Name & aryTaskName(i) & ","
                    End If
                Next i

                'Remove the final trailing , character from the task group shape name
                TaskShape.Name = Left(TaskShape.Name, TaskShape.Name.Length - 1)

                If intCount = 0 Then

                    TaskShape = GetGroupedTaskMainShape(TaskShape)

                End If

            Catch ex As Exception

            End Try

        Next 'go back and update the bar name for the task shape...

    End Sub

    Public Shared Sub UpdateTaskShapeID(ByVal TaskShape As PowerPoint.Shape, ByVal ID As Integer)

        'This sub updates all items within a group shape with the passed ID value...
        If TaskShape.HasGroupedItems Then

            ' Group members are renamed first, then the group itself, and all receive the same ID.
            For Each GroupShape As PowerPoint.Shape In TaskShape.GroupItems
                UpdateSingleTaskShapeID(GroupShape, ID)
            Next
            UpdateSingleTaskShapeID(TaskShape, ID)

        Else

            UpdateSingleTaskShapeID(TaskShape, ID)

        End If

    End Sub

    ''' <summary>
    ''' There is no Try here: a name with fewer than two elements throws to the caller.
    ''' </summary>
    Private Shared Sub UpdateSingleTaskShapeID(ByVal TaskShape As PowerPoint.Shape, ByVal ID As Integer)
        Dim AryNameArray As String()

        'Store the name of the task group shape in an array
        AryNameArray = Split(TaskShape.Name, ",")

        'Modify the ID number element
        AryNameArray(1) = ID

        'Rebuild the task shape name from the modified array
        TaskShape.Name = Join(AryNameArray, ",")
        ' Removing trailing and doubled commas drops empty elements, so "Tag,7,,Style," becomes
        ' "Tag,7,Style" and every element after a gap moves down one index.
        Do
            If Right(TaskShape.Name, 1) = "," Then
                TaskShape.Name = Left(TaskShape.Name, TaskShape.Name.Length - 1)
            End If
        Loop Until Not Right(TaskShape.Name, 1) = ","

        'just in case...
        Do
            If TaskShape.Name.Contains(",,") Then TaskShape.Name = TaskShape.Name.Replace(",,", ",")
        Loop Until Not TaskShape.Name.Contains(",,")

    End Sub

    Public Shared Sub UpdateTaskShapePrimaryType(ByVal TaskShape As PowerPoint.Shape, ByVal NewPrimaryType As String)

        'Check for invalid characters
        If TaskTypeCanBeUpdated(NewPrimaryType) Then
            ' On rejection only the message is shown and the name stays unchanged.
            UpdateTaskPrimaryType(TaskShape, NewPrimaryType)
        Else

            'task type cannot be updated.  Show message and do not update...
            MsgBox("""" & NewPrimaryType & """ cannot be used as a task type because it contains invalid characters. slashes or commas cannot be used.", MsgBoxStyle.Exclamation, "Presentation Professional")

        End If

    End Sub

    Public Shared Sub UpdateTaskShapeType(ByVal TaskShape As PowerPoint.Shape, ByVal NewType As String)

        'Check for invalid characters
        If TaskTypeCanBeUpdated(NewType) Then
            UpdateTaskType(TaskShape, NewType)
        Else

            'task type cannot be updated.  Show message and do not update...
            MsgBox("""" & NewType & """ cannot be used as a task type because it contains invalid characters. slashes or commas cannot be used.", MsgBoxStyle.Exclamation, "Presentation Professional")

        End If

    End Sub

    Private Shared Function TaskTypeCanBeUpdated(ByVal NewType As String) As Boolean

        ' Contains is case-sensitive. Text with no "/", "\" or "," passes. Text with "," never
        ' passes. Text with "/" or "\" passes only if it also contains "/Milestone", "/SMilestone"
        ' or "/FMilestone", e.g. "Design/Milestone". A Nothing value throws.
        If NewType.Contains("/") = False And _
           NewType.Contains("\") = False And _
           NewType.Contains(",") = False Then
            Return True
        Else
            If NewType.Contains(",") Or (NewType.Contains("/Milestone") = False _
            And NewType.Contains("/SMilestone") = False _
            And NewType.Contains("/FMilestone") = False) Then
                'no actual milestone type is used... it's simply a task set as a milestone...
                Return False
            Else
                'a milestone type is being used... that counts... tsk tsk tsk...
                Return True
            End If
        End If

    End Function

    Private Shared Sub UpdateTaskType(ByVal taskShape As PowerPoint.Shape, ByVal newType As String)

        InternalUpdateTaskType(taskShape, newType, False)

    End Sub

    Private Shared Sub UpdateTaskPrimaryType(ByVal taskShape As PowerPoint.Shape, ByVal newPrimaryType As String)

        InternalUpdateTaskType(taskShape, newPrimaryType, True)

    End Sub

    Private Shared Sub InternalUpdateTaskType(ByVal taskShape As PowerPoint.Shape, ByVal newType As String, primaryTypeOnly As Boolean)
        'Used exclusively to update type name after a type is renamed

        Dim intCount As Integer
        Dim aryTaskName() As String
        Dim i As Integer

        For intCount = 0 To 1 'perform this step once for the task group and once for the task shape...

            Try

                'Store the name array of the task shape
                aryTaskName = Split(taskShape.Name, ",")

                If primaryTypeOnly Then
                    ' Element 2 may hold slash-separated types, with the primary type first. With
                    ' newType "Build", "Design/Milestone" becomes "Build/Milestone". Without
                    ' primaryTypeOnly the whole element is replaced.
                    If aryTaskName(2).Contains("/") Then
                        'update primary type and leave the rest alone
                        Dim tempTypes() As String = aryTaskName(2).Split("/")
                        tempTypes(0) = newType
                        aryTaskName(2) = Join(tempTypes, "/")
                    Else
                        aryTaskName(2) = newType
                    End If
                Else
                    'change type element of task shape
                    aryTaskName(2) = newType
                End If

                'Update the task name with the modified array values
                For i = 0 To UBound(aryTaskName)
                    If i = 0 Then
                        taskShape.Name = aryTaskName(i) & ","
                    Else
                        taskShape.Name = taskShape.Name & aryTaskName(i) & ","
                    End If
                Next i

                'Remove the final trailing , character from the task group shape name
                taskShape.Name = Left(taskShape.Name, taskShape.Name.Length - 1)
                If intCount = 0 Then
                    taskShape = GetGroupedTaskMainShape(taskShape)
                End If

            Catch ex As Exception

            End Try

        Next 'go back and update the bar name for the task shape...

    End Sub

    Public Shared Function GetTaskMainText(ByVal TaskShape As PowerPoint.Shape) As String
        Dim i As Integer
        Dim DateStartIndex As Integer = -1
        Dim DateEndIndex As Integer = -1
        Dim HasADate As Boolean = False
        Dim TextStartIndex As Integer = -1
        Dim TextEndIndex As Integer = -1
        Dim MainShape As PowerPoint.Shape = GetGroupedTaskMainShape(TaskShape)

        For i = 0 To MainShape.TextFrame.TextRange.Text.Length - 1
            'look in the text range of the passed shape for the start and end of the date delimiters
            Select Case MainShape.TextFrame.TextRange.Text(i)
                Case "("
                    ' A later "(" before any ")" replaces this index, so the last "(" before a ")"
                    ' opens the block.
                    DateStartIndex = i
                Case ")"
                    DateEndIndex = i
            End Select

            'if both indices have been set, test to see if this is a date block or just text delimited by parenthesis
            If Not DateStartIndex = -1 And Not DateEndIndex = -1 Then

                'test to see if the text contained in the date block is a date...
                Try
                    ' Zero-based i meets one-based Mid here. Start DateStartIndex + 2 with length
                    ' DateEndIndex - DateStartIndex - 1 takes exactly the characters between the
                    ' parentheses. For "Design (3/4)", "(" is at 7 and ")" at 11, so Mid(text, 9,
                    ' 3) gives "3/4". A ")" seen before its "(" gives a negative length, Mid
                    ' throws, and the pair is dropped like any block that is not a date.
                    Dim testDate As Date = CType(Mid(MainShape.TextFrame.TextRange.Text, DateStartIndex + 2, DateEndIndex - DateStartIndex - 1), Date)
                    HasADate = True

                Catch ex As Exception
                    'by not doing anything, the has a date variable will remain set to false, therefore when evaluated,
                    'it will not meet the condition and the indexes will be reset
                    HasADate = False

                End Try

                ' A date block counts as the left block only while no left block has been found
                ' and its ")" is not the last character. Every other date block counts as the
                ' right block, including a second block that sits in the middle of the text.
                If HasADate Then

                    'check to see if the start date occurs at the beginning of the shape text (determined by whether or not the date end index is pointing
                    'to the last index of the text (DateEndIndex = textrange.Length - 1))
                    'set start index as the date index + 2 to account for space between date and text
                    If TextStartIndex = -1 And Not DateEndIndex = MainShape.TextFrame.TextRange.Text.Length - 1 Then
                        ' TextStartIndex is later used as a one-based Mid start, so it points at
                        ' the space after ")", and Trim removes that space. For "(3/3) Design
                        ' (3/4)" it is 6.
                        TextStartIndex = DateEndIndex + 2
                    Else
                        'date was found on the end of the string.  In this case the text end index will be set to the start of the date block minus one character.
                        'returned string should be minus first character which is just a space delimiter
                        TextEndIndex = DateStartIndex + 1

                    End If

                End If

                'reset loop variables just in case another date block is encountered
                DateStartIndex = -1
                ' The indices are reset after every complete pair, whether it held a date or not.
                DateEndIndex = -1

            End If

        Next

        ' TextEndIndex is the one-based position of the right "(", so TextEndIndex -
        ' TextStartIndex is the length up to just before it. For "(3/3) Design (3/4)": start 6,
        ' end 14, and Mid(text, 6, 8) is " Design ", trimmed to "Design". A right block alone, as
        ' in "Design (3/4)", gives Mid(text, 1, 7). Text with no date block is returned untrimmed.
        If TextStartIndex = -1 Then
            'if the text start index is equal to -1, then we test the end index
            If TextEndIndex = -1 Then

                'if both the start and end indices are -1, then no dates were found in the text, therefore we simply return the full text string
                Return MainShape.TextFrame.TextRange.Text
            Else

                'if the start index is -1, but the end index is valid, then the date block was found at the end of the string.
                'therefore return the substring that resides at the start position through the one-based index (because we're frakking with the string, i guess...)
                'of the end index minus 1.  the extra -1 (minus one minus end index) is necessary because VB is the reincarnation of Satan...
                Return Trim(Mid(MainShape.TextFrame.TextRange.Text, 1, TextEndIndex - 1))

            End If

        Else
            'start index is valid, if the end index is invalid, the date block was found at the start of the shape...  ugh, stupid programmers...
            If TextEndIndex = -1 Then
                'return the substring that resides at the start index of the string through the end of the string object...
                'trim as well to take care of leading/trailing spaces
                Return Trim(Mid(MainShape.TextFrame.TextRange.Text, TextStartIndex, MainShape.TextFrame.TextRange.Text.Length))
            Else
                'both indices are valid, which is weird since it would mean the shape has text both before the first date block and after the last date block...
                'return the substring that resides at the start index of the string through (the end index - the start index)... yeah... shut up and get a beer...
                'trim as well to take care of leading/trailing spaces
                Return Trim(Mid(MainShape.TextFrame.TextRange.Text, TextStartIndex, TextEndIndex - TextStartIndex))
            End If

        End If

    End Function

    Public Shared Function GetTaskDisplayDates(ByVal TextShape As PowerPoint.Shape) As String
        Dim i As Integer
        Dim DateStartIndex As Integer = -1
        Dim DateEndIndex As Integer = -1
        Dim blockDate As Date
        Dim HasADate As Boolean = False
        Dim TextStartIndex As Integer = -1
        Dim oPres As PowerPoint.Presentation = ShapeUtilities.GetShapePresentation(TextShape)
        Dim SlideID As Integer = ShapeUtilities.GetShapeSlideID(TextShape)
        Dim MainShape As PowerPoint.Shape = GetGroupedTaskMainShape(TextShape)
        ' The start date is read from the task shape found by ID on the same slide, while the
        ' display format is read from MainShape.
        Dim TaskShape As PowerPoint.Shape = GetTaskShapeByID(oPres, SlideID, GetTaskShapeID(TextShape))
        GetTaskDisplayDates = ""

        For i = 0 To MainShape.TextFrame.TextRange.Text.Length - 1
            'look in the text range of the passed shape for the start and end of the date delimiters
            Select Case MainShape.TextFrame.TextRange.Text(i)
                Case "("
                    DateStartIndex = i
                Case ")"
                    DateEndIndex = i
            End Select

            'if both indices have been set, test to see if this is a date block or just text delimited by parenthesis
            If Not DateStartIndex = -1 And Not DateEndIndex = -1 Then

                'test to see if the text contained in the date block is a date...
                Try
                    ' Same slicing as in GetTaskMainText: only the characters between the
                    ' parentheses are parsed.
                    blockDate = CType(Mid(MainShape.TextFrame.TextRange.Text, DateStartIndex + 2, DateEndIndex - DateStartIndex - 1), Date)
                    HasADate = True

                Catch ex As Exception
                    'by not doing anything, the has a date variable will remain set to false, therefore when evaluated,
                    'it will not meet the condition and the indexes will be reset
                    HasADate = False

                End Try

                If HasADate Then

                    'check to see if the start date occurs at the beginning of the shape text (determined by whether or not the date end index is pointing
                    'to the last index of the text (DateEndIndex = textrange.Length - 1))
                    'set start index as the date index + 2 to account for space between date and text
                    If TextStartIndex = -1 And Not DateEndIndex = MainShape.TextFrame.TextRange.Text.Length - 1 Then

                        ' The stored start is formatted with the shape's display format, and that
                        ' text is converted back to a Date for the comparison. The test is
                        ' therefore against the date as shown, not the full stored date. Any date
                        ' block that does not match the start is labelled as the finish.
                        If blockDate = Format(GetTaskShapeStart(TaskShape), GetTaskDisplayDateFormat(MainShape)) Then
                            ' The result is "start date left," or "finish date left," optionally
                            ' followed by the right part, e.g. "start date left,finish date
                            ' right". A left-only result keeps its trailing comma, and text with
                            ' no date block gives "".
                            GetTaskDisplayDates = "start date left,"
                        Else
                            GetTaskDisplayDates = "finish date left,"
                        End If

                        TextStartIndex = DateEndIndex + 2
                    Else
                        'date was found on the end of the string
                        If blockDate = Format(GetTaskShapeStart(TaskShape), GetTaskDisplayDateFormat(MainShape)) Then
                            GetTaskDisplayDates = GetTaskDisplayDates & "start date right"
                        Else
                            GetTaskDisplayDates = GetTaskDisplayDates & "finish date right"
                        End If

                    End If

                End If

                'reset loop variables just in case another date block is encountered
                DateStartIndex = -1
                DateEndIndex = -1

            End If

        Next

    End Function

    Public Shared Function GetTaskDisplayDateFormat(ByVal TaskShape As PowerPoint.Shape) As String
        Dim intCount As Integer

        'set default value
        GetTaskDisplayDateFormat = "M/d"

        Try

            'Store the name array of the task shape
            Dim aryTaskName() As String = Split(TaskShape.Name, ",")

            For intCount = 0 To UBound(aryTaskName)
                'test array values for task display date value and strip out date format if found
                If aryTaskName(intCount).ToLower.Contains("date format:") Then
                    ' "Date Format:" is 12 characters, so Mid from 13 returns the rest: "Date
                    ' Format:MMM d" gives "MMM d". The offset holds only when the tag begins the
                    ' element. A format can never hold a comma, because the name is split on
                    ' commas.
                    GetTaskDisplayDateFormat = Mid(aryTaskName(intCount), 13, aryTaskName(intCount).Length - 12)
                    Exit For
                End If
            Next

        Catch ex As Exception
            'reset the date format to the default in case something weird happened...
            GetTaskDisplayDateFormat = "M/d"
        End Try

    End Function

    Public Shared Sub UpdateTaskDisplayDateFormat(ByVal TaskShape As PowerPoint.Shape, ByVal NewDateFormat As String)
        Dim intCount As Integer

        Try

            'Store the name array of the task shape
            Dim aryTaskName() As String = Split(TaskShape.Name, ",")

            'change date format element of task shape
            For intCount = 0 To UBound(aryTaskName)
                If aryTaskName(intCount).ToLower.Contains("date format:") Then
                    ' Only an existing element is changed; when the name has no date format
                    ' element, none is added. An empty format clears the element, and the rebuild
                    ' then drops it.
                    If NewDateFormat <> "" Then
                        aryTaskName(intCount) = "Date Format:" & NewDateFormat
                    Else
                        aryTaskName(intCount) = ""
                    End If
                    Exit For
                End If
            Next

            'Update the task name with the modified array values
            For intCount = 0 To UBound(aryTaskName)
                If intCount = 0 Then
                    TaskShape.Name = aryTaskName(intCount) & ","
                Else
                    ' Every empty element after the first is dropped, not only the one cleared
                    ' above, so later elements can move to lower indices.
                    If aryTaskName(intCount) <> "" Then
                        TaskShape.Name = TaskShape.Name & aryTaskName(intCount) & ","
                    End If
                End If
            Next

            'Remove the final trailing , character from the task group shape name
            TaskShape.Name = Left(TaskShape.Name, TaskShape.Name.Length - 1)

        Catch ex As Exception

        End Try

    End Sub

    Public Shared Function GetTaskLeftDisplayDate(ByVal TaskShape As PowerPoint.Shape) As String
        Dim intCount As Integer

        'set default value
        GetTaskLeftDisplayDate = "No Date Left"

        Try

            'Store the name array of the task shape
            Dim aryTaskName() As String = Split(TaskShape.Name, ",")

            For intCount = 0 To UBound(aryTaskName)
                'test array values for task display date value and strip out the left display date if found
                If aryTaskName(intCount).ToLower.Contains("display dates:") Then
                    ' "display dates:" is 14 characters, so the value starts at 15: "Display
                    ' Dates:start date left;finish date right" gives "start date left".
                    GetTaskLeftDisplayDate = Split(Mid(aryTaskName(intCount), 15, aryTaskName(intCount).Length), ";")(0)
                    Exit For
                End If
            Next

        Catch ex As Exception

        End Try

    End Function

    Public Shared Function GetTaskRightDisplayDate(ByVal TaskShape As PowerPoint.Shape) As String
        Dim intCount As Integer

        'set default value
        GetTaskRightDisplayDate = "No Date Right"

        Try

            'Store the name array of the task shape
            Dim aryTaskName() As String = Split(TaskShape.Name, ",")

            For intCount = 0 To UBound(aryTaskName)
                'test array values for task display date value and strip out the right display date if found
                If aryTaskName(intCount).ToLower.Contains("display dates:") Then
                    ' The right date is the part after ";". A value without ";" throws, is caught,
                    ' and leaves "No Date Right".
                    GetTaskRightDisplayDate = Split(Mid(aryTaskName(intCount), 15, aryTaskName(intCount).Length), ";")(1)
                    Exit For
                End If
            Next

        Catch ex As Exception

        End Try

    End Function

    Public Shared Sub UpdateTaskDisplayDates(ByVal TaskShape As PowerPoint.Shape, ByVal DisplayDateString As String)

        Dim intCount As Integer

        Try

            'Store the name array of the task shape
            Dim aryTaskName() As String = Split(TaskShape.Name, ",")

            'change dates element of task shape
            For intCount = 0 To UBound(aryTaskName)
                If aryTaskName(intCount).ToLower.Contains("display dates:") Then
                    If DisplayDateString <> "" Then
                        ' Written in lower case, while SetDisplayDatesInShapeName writes "Display
                        ' Dates:". The readers lower-case before matching, so both forms are
                        ' found.
                        aryTaskName(intCount) = "display dates:" & DisplayDateString
                    Else
                        aryTaskName(intCount) = ""
                    End If
                    Exit For
                End If
            Next

            'Update the task name with the modified array values
            For intCount = 0 To UBound(aryTaskName)
                If intCount = 0 Then
                    TaskShape.Name = aryTaskName(intCount) & ","
                Else
                    If aryTaskName(intCount) <> "" Then
                        TaskShape.Name = TaskShape.Name & aryTaskName(intCount) & ","
                    End If
                End If
            Next

            'Remove the final trailing , character from the task group shape name
            TaskShape.Name = Left(TaskShape.Name, TaskShape.Name.Length - 1)

        Catch ex As Exception

        End Try

    End Sub

    Public Shared Sub SetDisplayDatesInShapeName(ByVal originalShp As PowerPoint.Shape, ByVal newShp As PowerPoint.Shape)

        ' The two defaults combine to "no date left;no date right" only when the original name
        ' carries no display dates. In that case nothing is moved.
        Dim DisplayDateString As String = GetTaskLeftDisplayDate(originalShp) & ";" & GetTaskRightDisplayDate(originalShp)
        If DisplayDateString.ToLower <> "no date left;no date right" Then
            ' The values are appended only when newShp has no date format yet. They are removed
            ' from the original in either case.
            If newShp.Name.ToLower.Contains("date format") = False Then
                newShp.Name = newShp.Name & ",Display Dates:" & DisplayDateString & ",Date Format:" & GetTaskDisplayDateFormat(originalShp)
            End If
            UpdateTaskDisplayDates(originalShp, "")
            UpdateTaskDisplayDateFormat(originalShp, "")
        End If

    End Sub

    Public Shared Sub SetPlaneNumberInShapeName(ByVal originalShp As PowerPoint.Shape, ByVal newShp As PowerPoint.Shape)

        ' determine if shape has a Plane property
        Dim iPlaneNum As Integer = GetShapePlaneNumber(originalShp)

        ' -1 is treated as no plane number.
        If iPlaneNum <> -1 Then
            ' add it into the newShp name, if not already there
            If newShp.Name.ToLower.Contains("plane:") = False Then
                newShp.Name = newShp.Name & ",Plane:" & iPlaneNum
            Else
                ' update the Plane number in case it changed (perhaps through the Plane Sorter)
                UpdateShapePlaneNumber(newShp, iPlaneNum)
            End If
        End If

    End Sub

    Public Shared Sub UpdateTaskShapeText(ByVal shp As PowerPoint.Shape, ByVal newText As String)
        Dim HasStartDateLeft As Boolean = False
        Dim HasStartDateRight As Boolean = False
        Dim HasFinishDateLeft As Boolean = False
        Dim HasFinishDateRight As Boolean = False

        'if the shape is translated to a 'formatted' gantt, the actual task bar shape is the left most
        'textbox in the group
        If TaskIsFormattedGantt(shp) Then
            ' For a formatted gantt, the display dates, format and text are all taken from the
            ' gantt text box.
            shp = GetGanttTaskTextBox(shp)
        End If

        Try

            ' The display-date choices are read from the name before the text is replaced. An
            ' unrecognised value leaves both flags for that side False.
            Select Case GetTaskLeftDisplayDate(shp).ToLower
                Case "start date left"
                    HasStartDateLeft = True
                    HasFinishDateLeft = False
                Case "finish date left"
                    HasFinishDateLeft = True
                    HasStartDateLeft = False
            End Select

            Select Case GetTaskRightDisplayDate(shp).ToLower
                Case "start date right"
                    HasStartDateRight = True
                    HasFinishDateRight = False
                Case "finish date right"
                    HasFinishDateRight = True
                    HasStartDateRight = False
            End Select

            ' If replacing the text throws, AddTaskDates is skipped and the error is swallowed.
            GetGroupedTaskMainShape(shp).TextFrame.TextRange.Text = newText
            AddTaskDates(shp, HasStartDateLeft, HasFinishDateLeft, HasStartDateRight, HasFinishDateRight, GetTaskDisplayDateFormat(shp))

        Catch ex As Exception

        End Try

    End Sub

    'Gets the associated textbox for a task that has been converted to the visual gantt object
    Public Shared Function GetGanttTaskTextBox(ByVal GanttTaskShape As PowerPoint.Shape) As PowerPoint.Shape
        Dim intShapeTaskID As Integer
        Dim oGanttTaskTextBox As PowerPoint.Shape = Nothing

        Dim oPres As PowerPoint.Presentation = ShapeUtilities.GetShapePresentation(GanttTaskShape)
        Dim SlideID As Integer = ShapeUtilities.GetShapeSlideID(GanttTaskShape)
        intShapeTaskID = GetTaskShapeID(GanttTaskShape)
        Try
            ' Shapes(name) throws when no shape has exactly this name, which triggers the
            ' case-insensitive search below. Nothing is returned when neither lookup finds a
            ' shape.
            oGanttTaskTextBox = oPres.Slides.FindBySlideID(SlideID).Shapes("BRASATEC Task Shape," & intShapeTaskID & ",Gantt Text")
        Catch ex As Exception

            oGanttTaskTextBox = (From shp As PowerPoint.Shape In oPres.Slides.FindBySlideID(SlideID).Shapes.Cast(Of Object)() _
                                 Where shp.Name.ToLower.Contains("brasatec task shape,") _
                                 AndAlso shp.Name.ToLower.Contains(",gantt text") _
                                 AndAlso shp.Name.Split(","c)(1) = CStr(intShapeTaskID) _
                                 Select shp).FirstOrDefault

        End Try
        Return oGanttTaskTextBox

    End Function

    ' determine whether the shape is directly editable (versus a shape within a grouped task shape or a shape contained on the map overlay)...
    Public Shared Function TaskShapeIsEditable(ByVal TaskShape As PowerPoint.Shape) As Boolean

        TaskShapeIsEditable = True

        ' A shape is editable only when its name contains the task tag in any case and it is not a
        ' piece of another task.
        If TaskShape.Name.ToLower.Contains("brasatec task shape") Then

            'Make sure the task shape is not a piece of another task shape...
            If TaskShapeIsNotATask(TaskShape) Then
                TaskShapeIsEditable = False
            End If

        Else
            TaskShapeIsEditable = False
        End If
    End Function

#End Region

End Class
