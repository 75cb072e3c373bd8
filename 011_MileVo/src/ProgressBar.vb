Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.VisualBasic.DateInterval

''' <summary>
''' Builds one rectangle per task, laid over the task's main shape. The bar's name carries the task
''' ID and percentage so later lookups and updates can find and read it.
''' </summary>
Public Class ProgressBar

#Region "public properties"
    Private _barColorRGB As Integer
    Private _autoCalcPct As Boolean

    Public Property AutoCalcPct() As Boolean
        Get
            Return _autoCalcPct
        End Get
        Set(value As Boolean)
            _autoCalcPct = value
        End Set
    End Property

    Public Property PctComplete() As Integer
        Get
            Return _pctComplete
        End Get
        Set(value As Integer)
            _pctComplete = value
        End Set
    End Property

#End Region
#Region "private properties"

    ''' <summary>
    ''' This is stored as Double, but PctComplete exposes it as Integer. The names and text use this
    ''' field directly.
    ''' </summary>
    Private _pctComplete As Double
    Private _position As String
    Private _pctCptTextAlignment As String
#End Region

    REM PURPOSE: the object constructor for the progress bars 

    Public Sub New(FillColorArgb As Integer, PercentComplete As Integer, ProgressBarPosition As String, PctCompleteTextAlignment As String)
        ' Fill.ForeColor.RGB takes an RGB value, so the ARGB input is converted once here.
        _barColorRGB = ColorUtilities.ARGBToRGB(FillColorArgb)
        _autoCalcPct = False
        _pctComplete = PercentComplete
        _position = ProgressBarPosition
        _pctCptTextAlignment = PctCompleteTextAlignment
    End Sub

    Public Sub New(FillColorArgb As Integer, ProgressBarPosition As String, PctCompleteTextAlignment As String)
        _barColorRGB = ColorUtilities.ARGBToRGB(FillColorArgb)
        ' In this form _pctComplete stays 0 until GetPctComplete calculates it from the status
        ' line.
        _autoCalcPct = True
        _position = ProgressBarPosition
        _pctCptTextAlignment = PctCompleteTextAlignment
    End Sub

    REM PURPOSE: public function that will create the progress bar shape
    Public Sub CreateProgressBarShape(taskShp As Shape)

        Dim left As Double = 0
        Dim width As Double = 0
        Dim height As Double = 0
        ' top stays 0 when the position text matches none of the three cases. "top of the task"
        ' centres the bar on the task's upper edge. Example: an 18 pt task gets a 6 pt bar, and
        ' "middle" puts its top at Top + 9 - 3.
        Dim top As Double = 0
        Dim pbShp As Shape
        Dim mainShp As Shape = Nothing

        REM GET THE MAIN TASK SHAPE SO THE PROGRESS BAR ONE EXTENDS UP TO THE END OF THE TASK STARTING AT THE LEFT BEGINING
        mainShp = Task.GetGroupedTaskMainShape(taskShp)

        REM GET PROGRESS BAR LEFT POSITION (SAME AS THE TASK)
        left = mainShp.Left

        REM GET PROGRESS BAR WIDTH (PCT COMPLETE OF TASK SHAPE)
        width = GetProgressBarWidth(taskShp, GetPctComplete(taskShp))

        REM STOP CREATING THE BAR IF THE WIDTH IS ZERO OR LESS
        If width <= 0 Then Exit Sub

        REM GET PROGRESS BAR HEIGHT, RULE = 1/3 TASK HEIGHT
        height = mainShp.Height / 3

        REM GET PROGRESS BAR TOP
        Select Case _position.ToLower
            REM MIDDLE OF THE TASK
            Case "middle of the task"
                REM TOP POSITION OF PB
                top = (mainShp.Top + (mainShp.Height / 2)) - (height / 2)

                REM TOP OF THE TASK
            Case "top of the task"
                REM TOP POSITION OF PB
                top = mainShp.Top - (height / 2)

                REM SAME HEIGHT AS THE TASK
            Case "same height as the task"
                REM TOP POSITION OF PB
                top = mainShp.Top

                REM HEIGHT POSITION OF PB
                height = mainShp.Height

        End Select

        REM ADD SHAPE TO SLIDE
        pbShp = ShapeUtilities.GetShapePresentation(taskShp).Slides.FindBySlideID(ShapeUtilities.GetShapeSlideID(taskShp)) _
            .Shapes.AddShape(Type:=MsoAutoShapeType.msoShapeRectangle, Left:=left, Top:=top, width:=width, height:=height)

        REM FORMAT SHAPE 
        With pbShp
            REM SOLID FILL AND THEN COLOR
            .Fill.Solid()
            .Fill.ForeColor.RGB = _barColorRGB

            REM NO LINE
            .Line.Visible = MsoTriState.msoFalse

            REM NO SHADOW
            .Shadow.Visible = MsoTriState.msoFalse

            REM NO 3D
            .ThreeD.Visible = MsoTriState.msoFalse

            REM SET TEXT AND PROPERTIES TO IDENTICAL
            TextTools.SetIdenticalTextAndFontProperties(mainShp, pbShp, False)

            REM name shape from task shape

            .Name = "BRASATEC Task Shape," & Task.GetTaskShapeID(taskShp) & ",Progress Bar," & _pctComplete


            REM IF TASK HAS ATTACHED ITEMS - THEN WE NEED TO CUT THE PROGRESS BAR TO MAKE IT SIT UNDER ANY ATTACHMENTS
            If taskShp.HasGroupedItems Then
                ' The cut merges shapes and returns a different shape, so pbShp must be reassigned
                ' before the percentage text is added below.
                pbShp = CutProgressBarShape(taskShp, pbShp)
            End If


            REM GET PCT CPT TEXT ALIGNMENT AND APPLY TO TEXT, CONTENT AND ALIGNMENT WILL BE APPLIED
            If pbShp IsNot Nothing AndAlso _pctCptTextAlignment.ToLower <> "none" Then
                ' In auto-calc mode GetPctComplete has already overwritten _pctComplete, so the
                ' text and the name both show the calculated value.
                pbShp.TextFrame.TextRange.Text = _pctComplete & "%"
                TextTools.SetTextAlignment(_pctCptTextAlignment.ToLower, pbShp)
            End If
        End With
    End Sub

    Public Shared Function GetProgressBarWidth(taskShp As Shape, percentComplete As Integer) As Double

        Dim mainShp = Task.GetGroupedTaskMainShape(taskShp)
        Dim width As Double

        REM CLIPPED TASKS NEED SPECIAL ADJUSTMENT
        If Task.IsClipped(taskShp) Then
            REM RETURN TRIMMED PCT COMPLETE
            Dim taskTimeline As Timeline = Timeline.ReturnTimelineObject(taskShp.Presentation, taskShp.SlideID)
            Dim startDate As Date = Task.GetTaskShapeStart(taskShp)
            Dim finishDate As Date = Task.GetTaskShapeFinish(taskShp)
            Dim left As Double
            Dim tempWidth As Double = Task.GetTaskWidth(taskTimeline, startDate, finishDate)
            left = Task.GetTaskLeft(taskTimeline, startDate)
            ' Clipped tasks take the percentage of the full date-based width, then remove the part
            ' cut off at the left. Example: the dates span 200 pt and 50% gives 100 pt; if the
            ' shape starts 30 pt right of the date-based left, the bar is 70 pt. A negative offset
            ' widens the bar.
            width = tempWidth * (percentComplete / 100)

            REM ADJUST FOR LEFT OFFSET, COULD BE NEGATIVE IF STARTS BEFORE
            Dim offset As Double = taskShp.Left - left
            width = width - offset
        Else
            REM NO TRIM, JUST CALC RELATIVE PCT
            width = mainShp.Width * (percentComplete / 100)
        End If
        Return width
    End Function

    Public Shared Function CutProgressBarShape(parentTaskShape As Shape, progressBarShape As Shape) As Shape

        If progressBarShape IsNot Nothing And parentTaskShape IsNot Nothing Then

            REM IF NO GROUPED ITEMS THEN DO NOTHING
            If parentTaskShape.HasGroupedItems Then

                REM ONLY CUTS SIMPLE TASKS (ONE DURATION BARS AND SPLIT BARS HAVE MANY SHAPES, NOT CUTABLE)
                If parentTaskShape.GroupItems.Count = 3 Then

                    REM NOT APPROPRIATE FOR SPLIT TASKS OR TASKS WITH MANY BAR SHAPES
                    REM CAN ONLY CUT A SIMPLE SINGLE BAR TASK
                    REM ONLY CUT IF TASK BAR IS SIMPLE (NON-SPLIT, SINGLE BAR)

                    REM MAKE SURE PROGRESS BAR SHAPE IS A REGULAR RECTANAGLE BEFORE PERFORMING MERGE OPERATIONS  
                    progressBarShape.AutoShapeType = MsoAutoShapeType.msoShapeRectangle

                    REM SAVE THE NAME OF THE PROGRESS BAR SHAPE - RESTORE AT END SINCE THE MERGE REPLACES
                    REM THE SIMPLE RECTANGLE WITH A NEW SHAPE
                    REM WORK WITH THE PROGRESS BAR SHAPE AS THE TARGET SO THAT IN THE END ITS GROUPED PROPERTIES AND OTHERS ARE
                    REM MORE LIKLEY TO BE PASSED DOWN
                    Dim tempName As String = progressBarShape.Name

                    REM GET AN EXTRA SHAPE TO THE LEFT AND THE RIGHT COPIED FROM THE TASK
                    REM TO USE IN MERGE (TOP AND BOTTOM OF TASK ARE THE SAME)

                    REM GET SHAPE TO LEFT OF PARENT
                    Dim firstShp As Shape = PasteOuterShape(parentTaskShape, True)
                    ' Only groups with exactly three items are cut, with items 2 and 3 taken as
                    ' the left and right outer shapes. The temporary names let both copies be
                    ' addressed in the Range by name.
                    firstShp.Name = "copied1"

                    REM GET SHAPE TO RIGHT OF PARENT
                    Dim secondShp As Shape = PasteOuterShape(parentTaskShape, False)
                    secondShp.Name = "copied2"
                    Dim lastId As Integer = (From shp As Shape In parentTaskShape.Presentation.Slides.FindBySlideID(parentTaskShape.SlideID).Shapes Select shp.Id).Max()

                    REM SUBTRACT THE COPIED LEFT AND RIGHT SHAPES FROM THE PROGRESS BAR SHAPE
                    parentTaskShape.Presentation.Slides.FindBySlideID(parentTaskShape.SlideID) _
                        .Shapes.Range(New String() {progressBarShape.Name, firstShp.Name, secondShp.Name}).MergeShapes(MsoMergeCmd.msoMergeSubtract, progressBarShape)

                    REM ONLY WAY IS TO ITERATE FOR NAME IF THE NAME IS A FREEFORM
                    REM RENAME THE NEWLY CREATED MERGED SHAPE BACK TO THE NAME THE PROGRESS BAR SHAPE HAD
                    REM NEED LINQ HERE
                    Dim query As IEnumerable(Of Shape) = From shp As Shape In parentTaskShape.Presentation.Slides.FindBySlideID(parentTaskShape.SlideID).Shapes
                                Where shp.Name.Contains("Freeform") AndAlso shp.Id > lastId
                                Order By shp.Id Descending
                                Select shp

                    ' The merge leaves a new shape whose name contains "Freeform" and gives no
                    ' handle to it, so the newest one created by the merge is taken. If the merge
                    ' leaves no such shape, Nothing is returned.
                    Dim finalSHp As Shape = query.FirstOrDefault
                    ' This restores the name saved before the merge so the task ID and percentage
                    ' can still be read from the new shape.
                    If finalSHp IsNot Nothing Then finalSHp.Name = tempName

                    REM RETURN MERGE SHAPE
                    Return finalSHp

                Else
                    Return progressBarShape
                End If
            Else
                Return progressBarShape
            End If

        End If

        ' Nothing is also returned when either argument is Nothing. And evaluates both checks.
        Return Nothing

    End Function

    REM COPIES AND PASTES THE LEFT OR THE RIGHT ITEM OF THE GROUPED TASK SHAPE AT THE SAME POSITION
    Private Shared Function PasteOuterShape(groupedTaskShape As Shape, ByVal leftShape As Boolean) As Shape

        Dim itemNum As Integer
        If leftShape = True Then
            REM LEFT ITEM NUM
            itemNum = 2
        Else
            REM RIGHT ITEM NUM
            itemNum = 3
        End If

        REM COPY THE LEFT OR THE RIGHT ITEM
        groupedTaskShape.GroupItems.Item(itemNum).Copy()

        ' The copy goes through the system clipboard. The pasted shape is then moved onto the
        ' original item's left and top so the subtraction removes exactly that area.
        Dim rng As ShapeRange = groupedTaskShape.Presentation.Slides.FindBySlideID(groupedTaskShape.SlideID).Shapes.Paste
        rng.Left = groupedTaskShape.GroupItems(itemNum).Left
        rng.Top = groupedTaskShape.GroupItems(itemNum).Top

        REM RETURN THE PASTED SHAPE NOT THE RANGE
        Return rng.Item(1)
    End Function


    REM PURPOSE: PRIVATE FUNCTION USED TO SET PCT COMPLETE IF TRUE
    Private Function GetPctComplete(taskShp As Shape) As Integer

        REM IF THIS IS AUTO CALC TYPE THEN GET THE PCT COMPLETE FROM THE DATA IN THE PROJECT
        If _autoCalcPct Then
            ' Auto-calc overwrites _pctComplete as a side effect, and the shape name and text read
            ' that field afterwards.
            _pctComplete = AutoCalcPctComplete(taskShp)
        End If

        Return _pctComplete

    End Function

    REM PURPOSE: PRIVATE FUNCTION USED TO SET PCT COMPLETE IF AUTO CALC IS TRUE        
    Private Function AutoCalcPctComplete(taskShp As Shape) As Integer
        Dim calcedPctComplete As Double = 0
        Dim slDate As Date
        Dim taskStart As Date
        Dim taskFinish As Date
        Dim duration As Integer
        Dim intervalType As DateInterval

        REM PURPOSE CALCULATE TASK PCT COMPLETE BASED ON THE CURRENT STATUS DATE FROM THE STATUS LINE 

        Dim statusLn As Shape = StatusLine.GetStatusLineShape(ShapeUtilities.GetShapePresentation(taskShp), ShapeUtilities.GetShapeSlideID(taskShp))
        taskStart = Task.GetTaskShapeStart(taskShp)
        taskFinish = Task.GetTaskShapeFinish(taskShp)
        duration = Task.GetTaskShapeDuration(taskShp)
        Dim taskTimeline As Timeline = Timeline.ReturnTimelineObject(ShapeUtilities.GetShapePresentation(taskShp), ShapeUtilities.GetShapeSlideID(taskShp))


        If statusLn IsNot Nothing Then

            ' A task starting on the status date gives 0 from the formula. A task finishing on or
            ' before it gives 100.
            slDate = StatusLine.GetStatusLineDate(statusLn)

            REM IF TASK STARTS AFTER STATUS LINE DATE, PCT COMPLETE IS 0
            If Task.GetTaskShapeStart(taskShp) <= slDate Then
                REM IF TASK ENDS BEFORE STATUS LINE DATE, PCT COMPLETE IS 100
                If Task.GetTaskShapeFinish(taskShp) <= slDate Then
                    calcedPctComplete = 100
                Else
                    REM DATE INTERVAL VARIABLE CHANGES CALC TO MINUTES
                    intervalType = taskTimeline.SmallestDateInterval
                    Select Case intervalType
                        ' For Day and Hour timelines the elapsed time is counted in minutes and
                        ' divided by duration, so duration is read as minutes here. Example: 240
                        ' minutes elapsed of a 960 duration gives 25.
                        Case Microsoft.VisualBasic.DateInterval.Day, Microsoft.VisualBasic.DateInterval.Hour
                            REM PCT COMPLETE TASK WILL COME FROM THE IMMEDIATE BEFORE CALC MADE ON THE START AND ENDDATES - NOT THE HIDDEN ROUNDED DUR
                            calcedPctComplete = Math.Round((CDbl(DateDiff(DateInterval.Minute, taskStart, slDate)) / duration) * 100, 0)
                            REM PCT COMPLETE TASK WILL COME FROM THE IMMEDIATE BEFORE CALC MADE ON THE START AND ENDDATES - NOT THE HIDDEN ROUNDED DUR
                        Case Else
                            ' Other timelines count whole days, e.g. 3 of 12 gives 25. Math.Round
                            ' uses banker's rounding here, so 12.5 becomes 12.
                            calcedPctComplete = Math.Round((CDbl(DateDiff(DateInterval.Day, taskStart, slDate)) / duration) * 100, 0)
                    End Select
                End If
            Else
                calcedPctComplete = 0
            End If
        Else
            ' No status line gives 0. A zero width then stops CreateProgressBarShape before any
            ' shape is added.
            calcedPctComplete = 0
        End If

        Return calcedPctComplete

    End Function

    REM PURPOSE:  FUNCTION TO CALCULATE PCT COMPLETE RELATIVE TO THE SPECIFIED STATUS LINE - NOT RELATIVE TO THE CURRENT DATE
    REM ORDINARILY WE CALC RELATIVE TO THE CURRENT LIVE DATE, BUT IF THE DATE USED IS DIFFERENENT THAN THEN IT OFTEN
    REM NEEDS TO BE COMPARING PCT COMPLETE RELATIVE TO STATUS DATE S ON FILE, RATHER THAN THAN TO THE SUPERCEDE STATUS DATE
    REM THE FUNCTION IS SHARED SO IT CAN ALSO BE CALLED WITHOUT CREATING THIS OBJECT TO USE IT
    Private Shared Function AutoCalcPctCompleteToStatusDate(taskShp As Shape, statusDate As Date) As Integer

        REM NOW GO GET THE PCT COMPLETE UP TO THE DATE IN THE TRIMMED SHAPE
        Dim calcedPctComplete As Integer

        ' A Nothing shape returns 0.
        If taskShp IsNot Nothing Then

            REM PURPOSE CALCULATE TASK PCT COMPLETE BASED ON THE DATE SPECIFIED 
            Dim taskStart As Date = Task.GetTaskShapeStart(taskShp)
            Dim taskFinish As Date = Task.GetTaskShapeFinish(taskShp)

            REM IF TASK STARTS AFTER STATUS LINE DATE, PCT COMPLETE IS 0
            If taskStart <= statusDate Then
                REM IF TASK ENDS BEFORE STATUS LINE DATE, PCT COMPLETE IS 100
                If taskFinish <= statusDate Then
                    calcedPctComplete = 100
                Else
                    REM THIS CODE HANDLES CALCULATING THE PCT COMPLETE WITH A TRIMMED TASK OR OTHER WAY AROUND
                    Dim taskTimeline As Timeline = Timeline.ReturnTimelineObject(ShapeUtilities.GetShapePresentation(taskShp), ShapeUtilities.GetShapeSlideID(taskShp))
                    Dim duration As Integer = Task.GetTaskShapeDuration(taskShp)
                    Dim intervalType As DateInterval = taskTimeline.SmallestDateInterval
                    REM DATE INTERVAL VARIABLE CHANGES CALC TO MINUTES
                    Select Case intervalType
                        Case Microsoft.VisualBasic.DateInterval.Day, Microsoft.VisualBasic.DateInterval.Hour
                            REM PCT COMPLETE TASK WILL COME FROM THE IMMEDIATE BEFORE CALC MADE ON THE START AND ENDDATES - NOT THE HIDDEN ROUNDED DUR
                            calcedPctComplete = Math.Round((CDbl(DateDiff(DateInterval.Minute, taskStart, statusDate)) / duration) * 100, 0)
                        Case Else
                            calcedPctComplete = Math.Round((CDbl(DateDiff(DateInterval.Day, taskStart, statusDate)) / duration) * 100, 0)
                    End Select
                End If
            Else
                calcedPctComplete = 0
            End If
        End If

        Return calcedPctComplete

    End Function

    REM PURPOSE:  GET THE ASSOCIATED TASK PROGRESS BAR SHAPE BASED ON THE PASSED IN TASK SHAPE
    Public Shared Function GetTaskProgressBarShape(TaskShp As Shape) As Shape

        Dim foundShape As Shape = Nothing
        Dim pres As Presentation = ShapeUtilities.GetShapePresentation(TaskShp)
        Dim slideID As Integer = ShapeUtilities.GetShapeSlideID(TaskShp)
        Dim taskID As Integer = Task.GetTaskShapeID(TaskShp)

        For Each Shp As Shape In pres.Slides.FindBySlideID(slideID).Shapes
            ' The match is lowercase, and the first shape on the slide holding this task's bar
            ' name is returned. If none is found the result is Nothing.
            If Shp.Name.ToLower.Contains("brasatec task shape," & taskID & ",progress bar") Then
                foundShape = Shp
                Exit For
            End If
        Next
        Return foundShape

    End Function

    REM PURPOSE:  GET THE TASK SHAPE OF THE PASSED IN PROGRESS BAR SHAPE
    Public Shared Function GetProgressBarsTaskShape(progressBarShape As Shape) As Shape

        Dim foundShape As Shape = Nothing
        Dim pres As Presentation = ShapeUtilities.GetShapePresentation(progressBarShape)
        Dim slideID As Integer = ShapeUtilities.GetShapeSlideID(progressBarShape)
        Dim taskID As Integer = Task.GetTaskShapeID(progressBarShape)

        REM MUST MAKE SURE THAT IF THERE ARE TASKS WITH FOLLOWER ITEMS THAT THE CORRECT TASK IS SELECTED
        REM BY CHECKING THAT THE TASK SHAPE ID OF THE TASK IS THE SAME AS THE MAIN TASK SHAPE ID
        REM BECAUSE THE BRASATEC TASK SHAPE ID PLUS PROGRESS BAR NAME CAN BE FOUND FOR MULTIPLE TASKS
        For Each Shp As Shape In pres.Slides.FindBySlideID(slideID).Shapes
            ' The match has no trailing comma, so task ID 1 also matches names carrying 12 or 105.
            ' The main-shape Id comparison below is what picks the right task.
            If Shp.Name.ToLower.Contains("brasatec task shape," & taskID) Then
                REM ALWAYS DO COMPARE WITH THE MAIN TASK SHAPE ID
                If Task.GetGroupedTaskMainShape(Shp).Id = taskID Then
                    foundShape = Shp
                    Exit For
                End If
            End If
        Next
        Return foundShape

    End Function

    REM PURPOSE:  GET THE ASSOCIATED PROGRESSBARS PCT COMPLETE VALUE 
    REM NOTE:  NEED TO PASS IN THE PB CORRECTLY
    Public Shared Function GetProgressBarPctComplete(ProgBarShape As Shape) As Integer

        ' The name is built as "BRASATEC Task Shape,<task id>,Progress Bar,<pct>", so field 3 holds
        ' the percentage. For example, "BRASATEC Task Shape,7,Progress Bar,40" gives 40. A name
        ' with fewer than four fields, or a non-numeric field, lands in the catch and yields 0.
        Dim txtArr As String() = Split(ProgBarShape.Name, ",")
        Dim PCT As Integer

        Try
            REM RETURN PCT 
            PCT = txtArr(3)
        Catch ex As Exception
            REM PCT IS NOT A NUMBER
            PCT = 0
        End Try

        Return PCT

    End Function

    REM PURPOSE:  SET THE ASSOCIATED PROGRESSBARS PCT COMPLETE VALUE 
    REM NOTE:  NEED TO PASS IN THE PB CORRECTLY
    Public Shared Sub UpdateProgressBarPctComplete(ProgBarShape As Shape, NewPctComplete As Integer)

        Dim txtArr As String() = Split(ProgBarShape.Name, ",")

        Try
            ' Only 0 to 100 is written. A negative value or anything above 100
            ' leaves the name's earlier percentage in place.
            If NewPctComplete >= 0 And NewPctComplete <= 100 Then
                txtArr(3) = NewPctComplete
                ProgBarShape.Name = Join(txtArr, ",")
            End If
        Catch ex As Exception

        End Try
    End Sub


    REM PURPOSE:  GET THE ASSOCIATED PROGRESSBARS PCT COMPLETE VALUE 

    Public Shared Function GetProgressBarMSPPctCompleteField(ProgBarShape As Shape) As String

        REM ALREADY,HAS TEXT ALTERNATIVE EXISTING NEED TO SPLIT
        REM STRING NAME,TASK,MSP %F:xx,NOTES:XXXXX
        Dim Output As String = ""
        Dim ArrText As String()
        Dim Counter As Integer

        ArrText = Split(ProgBarShape.AlternativeText, ",")

        REM LOOK FOR THE MSP %F
        For Counter = 0 To UBound(ArrText)
            If ArrText(Counter).ToLower.Contains("msp %f:") Then
                ' Mid is 1-based, so starting at 8 skips the seven characters of "MSP %F:", e.g.
                ' "MSP %F:45" gives "45". If several fields match the last one wins, and if none
                ' match the result is an empty string.
                Output = Mid(ArrText(Counter), 8, ArrText(Counter).Length - 7)
            End If

        Next

        Return Output

    End Function

    REM PURPOSE:  GIVEN A STATUS LINE THIS WILL UPDATE ALL THE PROGRESS BARS IN THE SLIDE ON STATUS LINE 
    REM ONLY RUNS IF A STATUS LINE IS SELECTED
    Public Shared Function ForceProgressBarsToStatusLine(Pres As Presentation, SlideID As Integer, AllTasks As Boolean) As Boolean
        REM PURPOSE:  PROGRESS BAR DISCONNECTED HAS OCCURED WE MUST MAKE ALL PROGRESS BARS ON SLIDE CURRENT
        REM RECALCULATE AND UPDATE THE PROGRESS BAR TO AGREE WITH THE CURRENT DATA

        Dim ReturnVal As Boolean = False
        ' Each bar is recalculated from the status line's date, not from the task's stored
        ' percentage. A bar whose task cannot be found is skipped.
        Dim statusLineShape As Shape
        Dim allShapes As List(Of Shape)
        Dim FilteredShapes As List(Of Shape)
        Dim ProgBar, ShpTask As Shape


        REM FUNCTIONALITY: CHECK FOR A TIMELINE AND STATUS LINE EXISTING IF SO PROCEED WITH PROGRESS BAR FORCING
        If Pres IsNot Nothing And SlideID <> Nothing Then

            REM FUNCTIONALITY: MAKE SURE A STATUS LINE EXISTS FIRST 
            REM CHECK IF STATUS LINE EXISTS FIRST.  IF IT DOES NOT THEN THERE IS NOT SUCH DATE AND NOT CONNECTED.  SO ONLY CHECKS IF THE PROGBARS 
            REM DATES AGREE WITH THE STATUS LINE                


            REM CHECK FOR A STATUS LINE EXISTING
            statusLineShape = StatusLine.GetStatusLineShape(Pres, SlideID)

            REM FUNCTIONALITY:  IF STATUS SELECTED GET ALL THE SHAPES (SELECTED)
            REM FUNCTIONALITY: IF STATUS LINE EXISTS THEN PROCEED WITH GETTING ALL THE PB 
            REM FUNCTIONALITY:  ARE THEY DISCONNECTED AND IF SO THEN FORCE THEM BACK TO THE STATUS LINE DATE
            REM FUNCTIONALITY:  WE MUST RELY ON THE STATUS DATE IN THE STATUS LINE NOT THE CURRENT DATE

            If statusLineShape IsNot Nothing Then

                REM CHECK IF ALLTASKS ARE FLAGGED IF SO THEN GET ALL THE SHAPES ON THE SLIDE
                If AllTasks = True Then
                    allShapes = Pres.Slides.FindBySlideID(SlideID).Shapes.ToList
                Else
                    allShapes = ShapeUtilities.GetSelectedShapes().ToList
                End If

                REM FILTER SHAPES BY SELECTION GROUP IF NOT THEN USE THE WHOLE SELECTION GROUP AS SELECTED

                REM FILTER THE SHAPES TO ONLY GET THE PROGRESS BARS
                FilteredShapes = (From s As Shape In allShapes _
                    Where Task.GetTaskShapeType(s) = "Progress Bar").ToList

                REM NOW GO THROUGH EACH PROGRESS BAR AND SEE IF ITS DISCONNECTED
                For Each ProgBar In FilteredShapes

                    REM RECALCULATE THIS PBS PCT COMPLETE RELATIVE TO THE NEW STATUS LINE DATE
                    REM GET ITS TASK SHAPE
                    ShpTask = ProgressBar.GetProgressBarsTaskShape(ProgBar)

                    REM FUNCTIONALITY:  IT CAN NOT UPDATE PROGRESS BAR WITHOUT FINDING TASK BECAUSE PCT CPT IS NOT EMBEDDED IN PB
                    If ShpTask IsNot Nothing Then

                        REM FUNCTIONALITY: FORCE TASK - THIS DOES NOT USE ALL THE MSP POPULATED PCT CPT VALUES BECAUSE WHEN FORCING CHANGE THE POINT
                        REM OF REFERENCE WHICH IS THE STATUS LINE NOT THE MSP UPDATED PCT COMPLETE
                        REM THE SMARTSHAPE IS BEING FORCED TO CORRECT POSITION TO THE STATUS LINE DATE AND NOT MSP DATA 
                        REM IF NOT DONE THIS WAY THEN THE PCT CPT DATA WILL BE DISCONNECTED FROM THAT IN THE SMARTSHAPE TASK
                        REM THUS CALC AND SET PCT TO BETWEEN THIS TASKS START DATE AND THE STATUS LINE DATE
                        REM THE SHAPE HAS ALREADY BEEN MOVED TO THE CORRECT POSITION.  NO MORE WORK FOR THE PARENT


                        REM FUNCTIONALITY: GET THE STATUS LINE DATE FROM THE SL SHAPE 
                        Dim AutoCalPCT As Integer = ProgressBar.AutoCalcPctCompleteToStatusDate(ShpTask, StatusLine.GetStatusLineDate(statusLineShape))

                        REM FUNCTIONALITY: NOW UPDATE THE PROGRESS BARS NAME WITH THE NEW PCT CPT
                        UpdateProgressBarPctComplete(ProgBar, AutoCalPCT)

                        REM UPDATE THE POSITION OF THE PROGRESS BAR TO THAT OF THE CURRENT TASK START DATE ETC
                        UpdateProgressBarToCurrentValues(ProgBar, ShpTask)

                    End If
                Next ProgBar

                REM FUNCTIONALITY: SEND ALL LINES AND ANY ATTACHED DEVICES TO THE BACK
                Task.SendEverythingToBack(Pres, SlideID)

                REM THIS IS ALWAYS OK IF THROUGH HERE BECAUSE NO HARD STOP PROBLEMS CAN BE ENCOUNTERED
                ReturnVal = True


            End If

        End If

        ' Returns False when Pres is Nothing, when SlideID is 0 (the Nothing comparison tests
        ' against 0) or when the slide has no status line. Otherwise it returns True, even if no
        ' bar was found or updated.
        Return ReturnVal

    End Function

    REM PURPOSE:  GIVEN A PROGRESS BAR UPDATE ITS POSITION TO ITS MAIN TASK SHAPE 

    Public Shared Sub UpdateProgressBarToCurrentValues(pb As Shape, parentShape As Shape)

        ' The main shape is resolved before the null check on pb, so parentShape must not be
        ' Nothing even when pb is.
        Dim taskShape As Shape = Task.GetGroupedTaskMainShape(parentShape)
        ' The alignment is read before the cut because the cut replaces pb with a new shape. It is
        ' reapplied to that shape afterwards.
        Dim txtAlign As String

        REM IF THE SHAPE DOES NOT EXIST ANY MORE BECAUSE IT WAS DELETED BY THE USER BYPASS UPDATING
        If pb IsNot Nothing Then

            REM CACHE THE PB ALIGNMNENT SETTING
            txtAlign = TextTools.GetShapeTextAlignment(pb)

            REM SIZE PROGRESS BAR IN PCT COMPLETE
            pb.Width = Math.Max(0, ProgressBar.GetProgressBarWidth(parentShape, ProgressBar.GetProgressBarPctComplete(pb)))

            REM MOVE PROGRESS BAR TO THE LEFT INLINE WITH THE LEFT EDGE OF THE MAIN TASK SHAPE
            pb.Left = taskShape.Left

            REM PUT THE PB UNDER ANY ATTACHED SHAPES
            REM ONLY CUT IF A GROUPED TASKSHAPE NOT JUST A TASK SHAPE - MUST CHECK PARENT SHAPE
            If parentShape.Name.ToLower.Contains("w/bar") Then
                ' Here "w/bar" in the parent's name decides the cut, not HasGroupedItems as at
                ' creation. The width set above is the name's percentage times the main shape
                ' width, e.g. 200 pt at 40 gives 80 pt, with the clipped-task adjustment used at creation.
                pb = ProgressBar.CutProgressBarShape(parentShape, pb)
            End If
            If pb Is Nothing Then Exit Sub

            REM RESTORE TEXT ALIGNMENT
            TextTools.SetTextAlignment(txtAlign, pb)

            REM BRING THE BARS TO THE FRONT IF THE TASK IS FORCED
            pb.ZOrder(MsoZOrderCmd.msoBringToFront)

            REM UPDATE THE PROGRESS BAR SHAPES TEXT OF PCT COMPLETE IF IT HAS TEXT
            REM MAKE THE PROGRESS BAR SHAPE TEXT SHOW THE CURRENT UPDATED PCT COMPPLETE VALUE NOT THE OLD ONE
            If String.IsNullOrWhiteSpace(pb.TextFrame.TextRange.Text) = False Then
                ' Only bars that already show text are refreshed, so bars created with alignment
                ' "none" stay blank.
                pb.TextFrame.TextRange.Text = ProgressBar.GetProgressBarPctComplete(pb).ToString & "%"
            End If

        End If

    End Sub


End Class
