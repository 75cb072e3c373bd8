Imports Microsoft.Office.Interop
Imports CyraVik.Common.FileServices
Imports FentaLin

Public Class MSPUtilities

#Region "Get Date Methods"

    ''' <summary>
    ''' Returns the earliest start (or start minus) date in the MS Project file that is selected in MS Project.
    ''' Dim ProjDate As Date = GetSelectedTasksMinStart()
    ''' </summary>
    ''' <param name="StartField">The Ms Project field that is looked at. The default value is Start. If start minus is specified, the lower start minus will be returned.</param>
    ''' <returns>Date</returns>
    ''' <remarks></remarks>
    Public Shared Function GetSelectedTasksMinStart(Optional ByVal StartField As String = "Start") As Date
        Dim App As NetOffice.MSProjectApi.Application
        Dim task As NetOffice.MSProjectApi.Task
        ' The search starts at DateTime.MaxValue, so an empty selection returns DateTime.MaxValue
        ' rather than a real date.
        Dim dtProjMinStart As DateTime = DateTime.MaxValue
        Dim dtTaskStart As DateTime

        Try
            ' If Project is not running, App is Nothing and the loop throws, so the result becomes
            ' Now.
            App = GetActiveMSProjectInstance()
            For Each task In App.ActiveSelection.Tasks
                If task IsNot Nothing Then
                    dtTaskStart = GetTaskDate(task, StartField)
                    If dtTaskStart < dtProjMinStart Then
                        dtProjMinStart = dtTaskStart
                    End If
                End If
            Next
        Catch ex As Exception
            ' Any failure discards the partial minimum and returns the current date and time.
            dtProjMinStart = Now
        End Try
        GetSelectedTasksMinStart = dtProjMinStart
    End Function

    ''' <summary>
    ''' Returns the earliest start date from the selection in MSP
    ''' </summary>
    ''' <param name="prjApp">A project application object - this permits efficiency if you have more than one piece of data you need from the project application object</param>
    ''' <param name="StartField">The Ms Project field that is looked at. The default value is Start.</param>
    ''' <returns>Date of the earliest start in the project file</returns>
    ''' <remarks></remarks>
    Public Shared Function GetSelectedTasksMinStart(ByVal prjApp As NetOffice.MSProjectApi.Application, Optional ByVal StartField As String = "Start") As Date

        Dim task As NetOffice.MSProjectApi.Task
        ' Same rules as the overload above: an empty selection gives DateTime.MaxValue, and any
        ' failure gives Now.
        Dim dtProjMinStart As DateTime = DateTime.MaxValue
        Dim dtTaskStart As DateTime

        Try
            For Each task In prjApp.ActiveSelection.Tasks
                If task IsNot Nothing Then
                    dtTaskStart = GetTaskDate(task, StartField)
                    If dtTaskStart < dtProjMinStart Then
                        dtProjMinStart = dtTaskStart
                    End If
                End If
            Next
        Catch ex As Exception
            dtProjMinStart = Now()
        End Try
        GetSelectedTasksMinStart = dtProjMinStart
    End Function

    ''' <summary>
    ''' Get the Minimum data that you max specify the field name and the field identifier that you are using
    ''' </summary>
    ''' <param name="PrjApp">MS Project Application Object</param>
    ''' <param name="FieldName">Name of the field that contains the field identifier. Use a String</param>
    ''' <param name="FieldIdentifier">The string vlaue for the field identifier</param>
    ''' <param name="StartField">The start field date to use for a minimum date criteria (default Start can also be passes as a string</param>
    ''' <returns>Date (the lowest start date)</returns>
    ''' <remarks></remarks>
    Public Shared Function GetSelectedTasksMinStart(ByVal PrjApp As NetOffice.MSProjectApi.Application, ByVal FieldName As String, ByVal FieldIdentifier As String, _
                                                    Optional ByVal StartField As String = "Start") As Date
        Dim task As NetOffice.MSProjectApi.Task
        ' An empty selection or no match gives DateTime.MaxValue; any failure gives Now.
        Dim dtStartMin As DateTime = DateTime.MaxValue
        Dim dtTaskStart As DateTime

        Try
            For Each task In PrjApp.ActiveSelection.Tasks
                If task IsNot Nothing Then
                    dtTaskStart = GetTaskDate(task, StartField)
                    ' Both sides of And are evaluated, so GetField runs for every task. Only tasks
                    ' whose field equals FieldIdentifier take part in the minimum.
                    If task.GetField(PrjApp.FieldNameToFieldConstant(FieldName)) = FieldIdentifier And dtTaskStart < dtStartMin Then
                        dtStartMin = dtTaskStart
                    End If
                End If
            Next
        Catch ex As Exception
            dtStartMin = Now
        End Try
        GetSelectedTasksMinStart = dtStartMin
    End Function

    ''' <summary>
    ''' Get the Minimum data that you max specify the field name and the field identifier that you are using
    ''' This variation will retunr the UID numbers that have the field name and field identifier.
    ''' </summary>
    ''' <param name="PrjApp">MS Project Application Object</param>
    ''' <param name="FieldName">Name of the field that contains the field identifier. Use a String</param>
    ''' <param name="FieldIdentifier">The string vlaue for the field identifier</param>
    ''' <param name="UIDArray">[Byref] UID array to store the UIDs of the tasks that have the select field name adn field identifier.</param>
    ''' <param name="StartField">The start field date to use for a minimum date criteria (default Start can also be passes as a string</param>
    ''' <returns>Date (the lowest start date)</returns>
    ''' <remarks></remarks>
    Public Shared Function GetSelectedTasksMinStart(ByVal PrjApp As NetOffice.MSProjectApi.Application, ByVal FieldName As String, ByVal FieldIdentifier As String, ByRef UIDArray() As Integer, _
                                                    Optional ByVal StartField As String = "Start") As Date

        Dim Task As NetOffice.MSProjectApi.Task
        Dim dtStartMin As DateTime = DateTime.MaxValue
        Dim i As Integer = 0
        Dim dtTaskStart As DateTime

        Try
            For Each Task In PrjApp.ActiveSelection.Tasks
                If Task IsNot Nothing Then
                    ' Only matching tasks are recorded. UIDArray is refilled from index 0 and
                    ' grows by one slot per match, so after 3 matches it holds exactly 3 UIDs.
                    ' With no match, the caller's array is left untouched.
                    If Task.GetField(PrjApp.FieldNameToFieldConstant(FieldName)) = FieldIdentifier Then
                        ReDim Preserve UIDArray(i)
                        UIDArray(i) = Task.UniqueID
                        i += 1

                        dtTaskStart = GetTaskDate(Task, StartField)
                        If dtTaskStart < dtStartMin Then
                            dtStartMin = dtTaskStart
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' On failure, the UIDs gathered so far stay in UIDArray while the date becomes Now.
            dtStartMin = Now()
        End Try

        GetSelectedTasksMinStart = dtStartMin
    End Function

    ''' <summary>
    ''' Returns the minimum start based on a array of UIDs a field name and a field identifier. UIDs on the list that DO NOT 
    ''' have the filed name and field identifier will not be used in determining the minimum start
    ''' </summary>
    ''' <param name="Prj">A project file object</param>
    ''' <param name="FieldName">The Ms Project Field Attribute Name</param>
    ''' <param name="FieldIdentifier">The Ms Project Filed Attribute Value</param>
    ''' <param name="ReturnUIDs">Will return an array that only contains the UIDs that have the the corresponding field name and identifier</param>
    ''' <param name="LoopUIDs">The Array of UIDs that are looped through for the minimum start</param>
    ''' <param name="StartField">[optional] level used for determing min start. Use similar names like "Start" or Start1</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' when ReturnUIDs is passed by reference it returns an integer array that contains onluy the UIDs that have the field name and 
    ''' field identifier.So if you loop based on approval type that will return only the UIDS 
    ''' </remarks>
    Public Shared Function GetTasksMinStart(ByVal Prj As NetOffice.MSProjectApi.Project, ByVal FieldName As String, ByVal FieldIdentifier As String, ByRef ReturnUIDs() As Integer, ByVal LoopUIDs() As Integer, _
                                            Optional ByVal StartField As String = "Start") As Date
        Dim index As Integer = 0
        Dim task As NetOffice.MSProjectApi.Task
        Dim dtStartMin As DateTime = DateTime.MaxValue
        Dim i As Integer = 0
        Dim dtTaskStart As DateTime

        Try
            ' LoopUIDs must not be Nothing: UBound then throws, the error is caught, and Now is
            ' returned. An empty array returns DateTime.MaxValue.
            For index = 0 To UBound(LoopUIDs)
                ' A UID missing from the project throws here, which ends the whole scan and
                ' returns Now.
                task = Prj.Tasks.UniqueID(LoopUIDs(index))

                If task IsNot Nothing Then
                    If task.GetField(Prj.Application.FieldNameToFieldConstant(FieldName)) = FieldIdentifier Then
                        ' ReturnUIDs is ByRef and ends up holding only the matching UIDs, in
                        ' LoopUIDs order, refilled from index 0.
                        ReDim Preserve ReturnUIDs(i)
                        ReturnUIDs(i) = LoopUIDs(index)
                        i += 1

                        dtTaskStart = GetTaskDate(task, StartField)
                        If dtTaskStart < dtStartMin Then
                            dtStartMin = dtTaskStart
                        End If
                    End If
                End If

            Next
        Catch ex As Exception
            dtStartMin = Now()
        End Try

        Return dtStartMin
    End Function
    ''' <summary>
    ''' Get a Max Finish date for a task that meets the requirements of the field name and filed identifier and which is selected
    ''' </summary>
    ''' <param name="PrjApp">The Project Application Object</param>
    ''' <param name="FieldName">Name of the field that contains the field identifier. Use a String</param>
    ''' <param name="FieldIdentifier">The string vlaue for the field identifier</param>
    ''' <param name="FinishField">The finish field date to use for a maximum date criteria (default Finish can also be passes as a string</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' This code will return a Max Finish date based on the passed filed name and field value. If you pass  the 
    ''' filed name and the filed value for the interim milestone approval type it will retunrd the Max of the interim milstone finish dates.
    ''' </remarks>

    Public Shared Function GetSelectedTasksMaxFinish(ByVal PrjApp As NetOffice.MSProjectApi.Application, ByVal FieldName As String, ByVal FieldIdentifier As String, Optional ByVal FinishField As String = "Finish") As Date
        Dim task As NetOffice.MSProjectApi.Task
        ' The running latest finish starts at DateTime.MinValue, so an empty selection or no match
        ' returns MinValue, and any failure returns Now.
        Dim dtMaxFinish As DateTime = DateTime.MinValue
        Dim dtTaskFinish As DateTime

        Try
            For Each task In PrjApp.ActiveSelection.Tasks
                If task IsNot Nothing Then
                    dtTaskFinish = GetTaskDate(task, FinishField)
                    ' Both sides of And are evaluated for every task; a finish only counts when
                    ' the field matches.
                    If task.GetField(PrjApp.FieldNameToFieldConstant(FieldName)) = FieldIdentifier And dtTaskFinish > dtMaxFinish Then
                        dtMaxFinish = dtTaskFinish
                    End If
                End If
            Next
        Catch ex As Exception
            dtMaxFinish = Now
        End Try

        Return dtMaxFinish
    End Function
    ''' <summary>
    '''  Get a Max Finish date for a task that meets the requirements of the field name and filed identifier and which is selected
    ''' </summary>
    ''' <param name="PrjApp">The Project Application Object</param>
    ''' <param name="FieldName">Name of the field that contains the field identifier. Use a String</param>
    ''' <param name="FieldIdentifier">The string vlaue for the field identifier</param>
    ''' <param name="UIDArray">UID of the task that have the correct field name and filed identifier</param>
    ''' <param name="FinishField">The finish field date to use for a maximum date criteria (default Finish can also be passes as a string</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetSelectedTasksMaxFinish(ByVal PrjApp As NetOffice.MSProjectApi.Application, ByVal FieldName As String, ByVal FieldIdentifier As String, _
                                                     ByRef UIDArray() As Integer, Optional ByVal FinishField As String = "Finish") As Date
        Dim task As NetOffice.MSProjectApi.Task
        ' No match gives DateTime.MinValue; any failure gives Now.
        Dim dtMaxFinish As DateTime = DateTime.MinValue
        Dim i As Integer = 0
        Dim dtTaskFinish As DateTime

        Try
            For Each task In PrjApp.ActiveSelection.Tasks
                If task IsNot Nothing Then
                    If task.GetField(PrjApp.FieldNameToFieldConstant(FieldName)) = FieldIdentifier Then
                        ReDim Preserve UIDArray(i)
                        UIDArray(i) = task.UniqueID
                        i += 1

                        dtTaskFinish = GetTaskDate(task, FinishField)
                        If dtTaskFinish > dtMaxFinish Then
                            dtMaxFinish = dtTaskFinish
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            dtMaxFinish = Now()
        End Try

        GetSelectedTasksMaxFinish = dtMaxFinish
    End Function

    ''' <summary>
    ''' Get the max finish date from the array of passed UIDs
    ''' </summary>
    ''' <param name="Prj">Project Object</param>
    ''' <param name="FieldName">Field Attribute Name</param>
    ''' <param name="FieldIdentifier">Field Attribute value</param>
    ''' <param name="ReturnUIDArray">List that will be returned</param>
    ''' <param name="LoopUIDs">UIDS used for random MS Project queries</param>
    ''' <param name="FinishField">The Ms PRoject Field used for the finish date calculation</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetTasksMaxFinish(ByVal Prj As NetOffice.MSProjectApi.Project, ByVal FieldName As String, ByVal FieldIdentifier As String, ByRef ReturnUIDArray() As Integer, _
                                             ByVal LoopUIDs() As Integer, Optional ByVal FinishField As String = "Finish") As Date
        Dim index As Integer
        Dim task As NetOffice.MSProjectApi.Task
        ' No match gives DateTime.MinValue; any failure gives Now.
        Dim dtMaxFinish As DateTime = DateTime.MinValue
        Dim i As Integer = 0
        Dim dtTaskFinish As DateTime

        Try
            ' LoopUIDs must not be Nothing, and any UID missing from the project ends the scan;
            ' either case returns Now.
            For index = 0 To UBound(LoopUIDs)
                task = Prj.Tasks.UniqueID(LoopUIDs(index))

                If task IsNot Nothing Then
                    If task.GetField(Prj.Application.FieldNameToFieldConstant(FieldName)) = FieldIdentifier Then
                        ReDim Preserve ReturnUIDArray(i)
                        ReturnUIDArray(i) = LoopUIDs(index)
                        i += 1

                        dtTaskFinish = GetTaskDate(task, FinishField)
                        If dtTaskFinish > dtMaxFinish Then
                            dtMaxFinish = dtTaskFinish
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            dtMaxFinish = Now()
        End Try

        Return dtMaxFinish
    End Function

    ''' <summary>
    ''' Returns the latest finish date in the MS Project file.
    ''' Dim ProjDate As Date = GetSelectedTasksMaxFinish()
    ''' </summary>
    ''' <param name="FinishField">The Ms Project field that is looked at. The default value is Finish.</param>
    ''' <returns>Date</returns>
    ''' <remarks></remarks>
    Public Shared Function GetSelectedTasksMaxFinish(Optional ByVal FinishField As String = "Finish") As Date
        Dim App As NetOffice.MSProjectApi.Application
        Dim task As NetOffice.MSProjectApi.Task
        ' An empty selection returns DateTime.MinValue. If Project is not running, the instance is
        ' Nothing, the loop throws, and Now is returned.
        Dim dtProjMaxFinish As DateTime = DateTime.MinValue
        Dim dtTaskFinish As DateTime

        Try
            App = GetActiveMSProjectInstance()
            For Each task In App.ActiveSelection.Tasks
                If task IsNot Nothing Then
                    dtTaskFinish = GetTaskDate(task, FinishField)
                    If dtTaskFinish > dtProjMaxFinish Then
                        dtProjMaxFinish = dtTaskFinish
                    End If
                End If
            Next
        Catch ex As Exception
            dtProjMaxFinish = Now()
        End Try

        GetSelectedTasksMaxFinish = dtProjMaxFinish
    End Function


    ''' <summary>
    ''' Get the latest finish date from th selection in MSP
    ''' </summary>
    ''' <param name="PrjApp">A project application object - this permits efficiency if you have more than one piece of data you need from the project application object</param>
    ''' <param name="FinishField">The Ms Project field that is looked at. The default value is Finish.</param>
    ''' <returns>Date of the latest finish in the selection</returns>
    ''' <remarks></remarks>
    Public Shared Function GetSelectedTasksMaxFinish(ByVal PrjApp As NetOffice.MSProjectApi.Application, Optional ByVal FinishField As String = "Finish") As Date

        Dim task As NetOffice.MSProjectApi.Task
        ' Same rules as the overload above, except that the caller supplies the instance.
        Dim dtProjMaxFinish As DateTime = DateTime.MinValue
        Dim dtTaskFinish As DateTime

        Try
            For Each task In PrjApp.ActiveSelection.Tasks
                If task IsNot Nothing Then
                    dtTaskFinish = GetTaskDate(task, FinishField)
                    If dtTaskFinish > dtProjMaxFinish Then
                        dtProjMaxFinish = dtTaskFinish
                    End If
                End If
            Next
        Catch ex As Exception
            dtProjMaxFinish = Now
        End Try
        GetSelectedTasksMaxFinish = dtProjMaxFinish
    End Function

#End Region


#Region "Project Methods"

    ''' <summary>
    ''' Returns true if Microsoft Project is open. If there is no accessible file that
    ''' is opened in Microsoft Project, you cannot get active project status date, or
    ''' Max of Min dates.
    ''' </summary>
    ''' <returns>True if Project is open, False if not.</returns>
    ''' <remarks></remarks>
    Public Shared Function ProjectIsOpen() As Boolean

        Dim FullName As String
        Dim ProjectOpen As Boolean = False

        Try

            ' This read fails when the instance is Nothing or there is no active project; either
            ' way the function returns False.
            FullName = GetActiveMSProjectInstance.ActiveProject.FullName
            ProjectOpen = True

        Catch ex As Exception
            ProjectOpen = False
        End Try

        Return ProjectOpen
    End Function

    ''' <summary>
    ''' Returns a reference to the Microsoft Project instance. Current method is to
    ''' determine the object version of the mathod. If the version changes from v2.123
    ''' to 2.123(2), you can change the version in just this one location.
    ''' </summary>
    ''' <returns>Reference to the Microsoft Project version object.</returns>
    ''' <remarks></remarks>
    Public Shared Function GetMSProjectApp() As NetOffice.MSProjectApi.Application
        ' Unlike CreateMSProjectApp, a failure to create the object is not caught here.
        Return New NetOffice.MSProjectApi.Application
    End Function

    ''' <summary>
    ''' Creates a new instance of the Microsoft Project Version assoicated with the utilites.
    ''' </summary>
    ''' <returns>The Creates the MS Project App</returns>
    ''' <remarks></remarks>
    Public Shared Function CreateMSProjectApp() As NetOffice.MSProjectApi.Application
        Dim prjApp As NetOffice.MSProjectApi.Application = Nothing
        Try
            ' Returns Nothing instead of throwing when the object cannot be created.
            prjApp = New NetOffice.MSProjectApi.Application
        Catch ex As Exception
            prjApp = Nothing
        End Try
        Return prjApp
    End Function

    ''' <summary>
    ''' Takes an array of UIDs and returns the minimum start of all those
    ''' UIDs. If an Integer array of UIDs is not specified the default
    ''' Start Field is returned. If a different Start Field is required,
    ''' specify the @field code.
    ''' Dim ProjectStartDate as Date = GetMinStart(<project>, <UID Array>)
    ''' </summary>
    ''' <returns>Minimum start date in ther UID array.</returns>
    ''' <remarks></remarks>
    Public Shared Function GetMinStart(ByVal Prj As NetOffice.MSProjectApi.Project, ByVal UIDs() As Integer, Optional ByVal field As String = "Start") As Date

        Dim i As Integer
        Dim dtStart As Date
        Dim dtMinStart As Date = DateTime.MaxValue

        ' A Nothing array returns DateTime.MaxValue.
        If Not UIDs Is Nothing Then

            For i = 0 To UBound(UIDs)
                ' Each UID has its own Try, so a missing UID is skipped and the rest still count.
                Try

                    dtStart = GetTaskDate(Prj.Tasks.UniqueID(UIDs(i)), field)

                    ' DateTime.MinValue is GetTaskDate's fallback for fields not named "start";
                    ' excluding it keeps an unread field of that kind from becoming the minimum.
                    If dtStart < dtMinStart And dtStart <> DateTime.MinValue Then
                        dtMinStart = dtStart
                    End If
                Catch ex As Exception
                End Try
            Next
        End If
        Return dtMinStart

    End Function

    ''' <summary>
    ''' Returns the current start of the task with the given unique ID
    ''' </summary>
    ''' <param name="Prj">Project Object</param>
    ''' <param name="UniqueID">Task Unique ID</param>
    ''' <returns>The start date or Date.Min value if the task cannot be read</returns>
    ''' <remarks></remarks>
    Public Shared Function GetTaskCurrentStart(ByVal Prj As NetOffice.MSProjectApi.Project, ByVal UniqueID As Integer) As Date
        Try
            ' A UID not in the project throws, and the result is DateTime.MinValue.
            GetTaskCurrentStart = Prj.Tasks.UniqueID(UniqueID).Start
        Catch ex As Exception
            GetTaskCurrentStart = DateTime.MinValue
        End Try
    End Function

    ''' <summary>
    ''' Returns the current finish of the task with the given unique ID
    ''' </summary>
    ''' <param name="Prj">Project Object</param>
    ''' <param name="UniqueID">Task Unique ID</param>
    ''' <returns>The finish date or Date.Min value if the task cannot be read</returns>
    ''' <remarks></remarks>
    Public Shared Function GetTaskCurrentFinish(ByVal Prj As NetOffice.MSProjectApi.Project, ByVal UniqueID As Integer) As Date
        Try
            GetTaskCurrentFinish = Prj.Tasks.UniqueID(UniqueID).Finish
        Catch ex As Exception
            GetTaskCurrentFinish = DateTime.MinValue
        End Try
    End Function

    ''' <summary>
    ''' Takes an array of UIDs and returns the maximum finish of all those UIDs.
    ''' Dim ProjectFinishDate as Date = GetMaxFinish(<project>, <UID Array>)
    ''' </summary>
    ''' <returns>Maximum finish date in the UID array.</returns>
    ''' <remarks></remarks>
    Public Shared Function GetMaxFinish(ByVal Prj As NetOffice.MSProjectApi.Project, ByVal UIDs() As Integer, Optional ByVal field As String = "Finish") As Date

        Dim i As Integer
        Dim dtFinish As Date
        Dim dtMaxFinish As Date = DateTime.MinValue

        ' A Nothing array returns DateTime.MinValue.
        If Not UIDs Is Nothing Then

            For i = 0 To UBound(UIDs)
                Try

                    dtFinish = GetTaskDate(Prj.Tasks.UniqueID(UIDs(i)), field)

                    ' DateTime.MaxValue is GetTaskDate's fallback for fields named "start";
                    ' excluding it keeps an unread field of that kind from becoming the maximum.
                    If dtFinish > dtMaxFinish And dtFinish <> DateTime.MaxValue Then
                        dtMaxFinish = dtFinish
                    End If
                Catch ex As Exception
                End Try
            Next
        End If
        Return dtMaxFinish

    End Function

    ''' <summary>
    ''' Returns the task type of a task. When the code field is Auto or the code field is empty the type
    ''' is determined from the task itself.
    ''' </summary>
    ''' <param name="t">MS Project Task</param>
    ''' <param name="CodeField">The field that holds the task type or Auto</param>
    ''' <param name="MakeMilestone">Turn tasks and summaries into milestones</param>
    ''' <param name="MakeFinishMilestone">Use finish milestones instead of start milestones</param>
    ''' <returns>The task type as a string</returns>
    ''' <remarks></remarks>
    Public Shared Function GetTaskType(ByVal t As NetOffice.MSProjectApi.Task, Optional ByVal CodeField As String = "Auto", Optional ByVal MakeMilestone As Boolean = False, Optional ByVal MakeFinishMilestone As Boolean = True) As String
        Dim TaskType As String

        ' Only the exact text "Auto" selects automatic typing. Both automatic paths read the
        ' active presentation and slide.
        If CodeField = "Auto" Then
            TaskType = GetAutoTaskType(t, PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID(), MakeMilestone, MakeFinishMilestone)
        Else
            Dim prjApp As NetOffice.MSProjectApi.Application
            ' The task's own application is preferred; a new application object is made only when
            ' the task has none.
            If t.Application IsNot Nothing Then
                prjApp = t.Application
            Else
                prjApp = GetMSProjectApp()
            End If

            ' Whatever text the code field holds is returned unchanged as the type name.
            TaskType = t.GetField(prjApp.FieldNameToFieldConstant(CodeField))

            'No Value In Field
            If TaskType = "" Then
                TaskType = GetAutoTaskType(t, PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID(), MakeMilestone, MakeFinishMilestone)
            End If
        End If

        Return TaskType
    End Function

    ''' <summary>
    ''' Works out the type string from the task's own flags and from the completion legends on the
    ''' given slide. A Nothing task gives "Task".
    ''' </summary>
    Private Shared Function GetAutoTaskType(ByVal t As NetOffice.MSProjectApi.Task, ByVal pres As PowerPoint.Presentation, ByVal slideID As Integer, Optional ByVal MakeMilestone As Boolean = False, Optional ByVal MakeFinishMilestone As Boolean = True) As String
        Dim TaskType As String = "Task"

        If t IsNot Nothing Then
            ' Select Case True takes the first case that is true, so a task that is both a summary
            ' and a milestone is typed "Summary".
            Select Case True
                Case t.Summary
                    TaskType = "Summary"
                    ' A "Complete" type is used only when the matching complete legend is on the
                    ' slide and the task is at 100%.
                    If Legend.CompleteLegendExistsOnSlide(pres, slideID, CompleteLegendType.SummaryComplete) AndAlso t.PercentComplete = 100 Then
                        TaskType = "Summary Complete"
                    End If
                    ' MakeMilestone replaces whatever type was set above, for summaries and
                    ' ordinary tasks; tasks already flagged as milestones are never converted.
                    If MakeMilestone Then
                        TaskType = GetStartFinishMilestoneTaskType(MakeFinishMilestone, Legend.CompleteLegendExistsOnSlide(pres, slideID, CompleteLegendType.MilestoneComplete), t)
                    End If
                Case t.Milestone
                    TaskType = "Milestone"
                    If Legend.CompleteLegendExistsOnSlide(pres, slideID, CompleteLegendType.MilestoneComplete) AndAlso t.PercentComplete = 100 Then
                        TaskType = "Milestone Complete"
                    End If
                Case Else
                    TaskType = "Task"
                    If Legend.CompleteLegendExistsOnSlide(pres, slideID, CompleteLegendType.TaskComplete) AndAlso t.PercentComplete = 100 Then
                        TaskType = "Task Complete"
                    End If
                    If MakeMilestone Then
                        TaskType = GetStartFinishMilestoneTaskType(MakeFinishMilestone, Legend.CompleteLegendExistsOnSlide(pres, slideID, CompleteLegendType.MilestoneComplete), t)
                    End If
            End Select
        End If

        Return TaskType
    End Function

    ''' <summary>
    ''' The declared return type is Object, but the value is always one of four strings. A finish
    ''' milestone counts as complete only at 100%, a start milestone as soon as PercentComplete is
    ''' above 0, and in both cases only when the milestone complete legend exists.
    ''' </summary>
    Private Shared Function GetStartFinishMilestoneTaskType(ByVal FinishMS As Boolean, ByVal MilestoneComplete As Boolean, ByVal t As NetOffice.MSProjectApi.Task) As Object
        Dim TaskType As String

        If FinishMS Then
            If MilestoneComplete And t.PercentComplete = 100 Then
                TaskType = "FMilestone Complete"
            Else
                TaskType = "FMilestone"
            End If
        ElseIf MilestoneComplete And t.PercentComplete > 0 Then
            TaskType = "SMilestone Complete"
        Else
            TaskType = "SMilestone"
        End If

        Return TaskType
    End Function

    ''' <summary>
    ''' Returns the full names of all project files open in Microsoft Project
    ''' </summary>
    ''' <returns>An array of file names or nothing if Project is not open</returns>
    ''' <remarks></remarks>
    Public Shared Function GetOpenProjectFileNames() As String()
        ' Stays Nothing when Project is not open.
        Dim FileNames() As String = Nothing

        If ProjectIsOpen() Then
            Dim i As Integer
            Dim prjApp As NetOffice.MSProjectApi.Application = GetMSProjectApp()

            ' Projects is indexed from 1, hence i + 1, while the result array is indexed from 0.
            For i = 0 To prjApp.Projects.Count - 1
                Dim FileName As String = prjApp.Projects(i + 1).FullName
                ReDim Preserve FileNames(i)
                FileNames(i) = FileName
            Next
        End If

        Return FileNames
    End Function

    ''' <summary>
    ''' Returns the open project that has the passed full file name
    ''' </summary>
    ''' <param name="openProjectFileName">Full name of the project file</param>
    ''' <returns>The project object or nothing</returns>
    ''' <remarks></remarks>
    Public Shared Function GetOpenProjectFromProjectFileName(ByVal openProjectFileName As String) As NetOffice.MSProjectApi.Project

        If Not ProjectIsOpen() Then
            Return Nothing
        End If

        Dim prjApp As NetOffice.MSProjectApi.Application = GetMSProjectApp()

        For Each prj As NetOffice.MSProjectApi.Project In prjApp.Projects
            ' Needs an exact FullName match; the first match is returned.
            If prj.FullName = openProjectFileName Then
                Return prj
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns true if the project file is open in Microsoft Project
    ''' </summary>
    ''' <param name="FileFullName">Full name of the project file</param>
    ''' <returns>True if the file is open</returns>
    ''' <remarks></remarks>
    Public Shared Function IsProjectFileOpen(ByVal FileFullName As String) As Boolean
        Dim FileNames() As String = GetOpenProjectFileNames()

        If FileNames IsNot Nothing Then
            ' When no file is open, FileNames is Nothing and the result is False.
            Return FileNames.Any(Function(f) f = FileFullName)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the full name of the active project file
    ''' </summary>
    ''' <returns>The file name or an empty string if Project is not open</returns>
    ''' <remarks></remarks>
    Public Shared Function GetActiveProjectFileName() As String
        Dim FileName As String = ""

        If ProjectIsOpen() Then
            FileName = GetMSProjectApp().ActiveProject.FullName
        End If

        Return FileName
    End Function

    ''' <summary>
    ''' Lets the user browse for a project file
    ''' </summary>
    ''' <returns>The selected file name or an empty string</returns>
    ''' <remarks></remarks>
    Public Shared Function BrowseForProjectFile() As String
        Dim OpenFileDialog As New System.Windows.Forms.OpenFileDialog
        Dim FileName As String = ""

        OpenFileDialog.Title = "Open MS Project File"
        OpenFileDialog.InitialDirectory = "C:\"
        ' This pattern also matches extensions that only begin with .mpp.
        OpenFileDialog.Filter = "Project files (*.mpp*)|*.mpp*"
        OpenFileDialog.FilterIndex = 2
        OpenFileDialog.RestoreDirectory = True

        ' Cancelling the dialog returns an empty string.
        If OpenFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            FileName = OpenFileDialog.FileName
        End If

        Return FileName
    End Function

    ''' <summary>
    ''' Lets the user browse for one or more project files
    ''' </summary>
    ''' <returns>The selected file names or nothing</returns>
    ''' <remarks></remarks>
    Public Shared Function BrowseForProjectFiles() As String()
        Dim OpenFileDialog As New System.Windows.Forms.OpenFileDialog
        Dim FileNames() As String = Nothing

        OpenFileDialog.Title = "Open MS Project File"
        OpenFileDialog.Filter = "Project files (*.mpp*)|*.mpp*"
        OpenFileDialog.FilterIndex = 2
        OpenFileDialog.RestoreDirectory = True
        OpenFileDialog.Multiselect = True

        ' Cancelling the dialog returns Nothing.
        If OpenFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            FileNames = OpenFileDialog.FileNames
        End If

        Return FileNames
    End Function

    ''' <summary>
    ''' Returns the project object for the file path. If the file is not open it is opened read only and its window is hidden.
    ''' </summary>
    ''' <param name="filePath">Full name of the project file</param>
    ''' <returns>The project object or nothing</returns>
    ''' <remarks></remarks>
    Public Shared Function SetProjectObject(ByVal filePath As String) As NetOffice.MSProjectApi.Project
        Dim prjApp As NetOffice.MSProjectApi.Application = Nothing
        Dim prj As NetOffice.MSProjectApi.Project = Nothing

        prjApp = GetMSProjectApp()

        If prjApp IsNot Nothing Then

            ' A project that is already open is reused; the file is only opened when no open
            ' project matches.
            prj = GetProjectObject(filePath, prjApp)

            If prj Is Nothing And prjApp IsNot Nothing Then

                ' Screen updating is turned off before opening and back on at the end. Both Try
                ' blocks below swallow their errors, so the setting is always restored.
                prjApp.ScreenUpdating = False

                'Open File
                Try
                    ' The second argument opens the file read-only. The project is then looked up
                    ' again by path, because FileOpenEx returns a success flag, not the project.
                    prjApp.FileOpenEx(filePath, True)
                    prj = GetProjectObject(filePath, prjApp)
                Catch ex As Exception
                    prj = Nothing
                End Try

                'Hide Window
                Try
                    If prj IsNot Nothing Then
                        prjApp.WindowHide(prj.FullName)
                    End If
                Catch ex As Exception
                End Try

                prjApp.ScreenUpdating = True

            End If
        End If

        Return prj
    End Function

    ''' <summary>
    ''' Returns the project object for the selected project file and alerts the user if it cannot be read
    ''' </summary>
    ''' <param name="filePath">Full name of the project file</param>
    ''' <returns>The project object or nothing</returns>
    ''' <remarks></remarks>
    Public Shared Function GetProjectObjectFromSelectedProject(ByVal filePath As String) As NetOffice.MSProjectApi.Project
        Dim prj As NetOffice.MSProjectApi.Project = GetOpenProjectFromProjectFileName(filePath)

        If prj Is Nothing Then
            ' A path that is not an existing file on disk is never opened, and the user gets the
            ' message below instead.
            If IO.File.Exists(filePath) Then
                prj = SetProjectObject(filePath)
            End If

            If prj Is Nothing Then
                MsgBox("The Project file selected cannot be read. Please select a different project and try again.", MsgBoxStyle.Critical, "Presentation Professional")
            End If
        End If

        Return prj
    End Function

    Private Shared Function GetProjectObject(ByVal filePath As String, ByVal prjApp As NetOffice.MSProjectApi.Application) As NetOffice.MSProjectApi.Project
        Dim i As Integer
        Dim prj As NetOffice.MSProjectApi.Project = Nothing

        ' Projects is indexed from 1. The loop does not stop at a match, so if several projects
        ' match, the last one is returned.
        For i = 1 To prjApp.Projects.Count
            ' Paths containing "<>" are matched on Project.Name, with the .mpp extension removed
            ' on both sides. All other paths need an exact FullName match.
            If filePath.Contains("<>") Then
                If FileHelper.GetFileNameWithoutExtension(prjApp.Projects(i).Name, ".mpp") = FileHelper.GetFileNameWithoutExtension(filePath, ".mpp") Then
                    prj = prjApp.Projects(i)
                End If
            ElseIf prjApp.Projects(i).FullName = filePath Then
                prj = prjApp.Projects(i)
            End If
        Next

        Return prj
    End Function

    ''' <summary>
    ''' Returns the UIDs that exist in the project
    ''' </summary>
    ''' <param name="prj">Project Object</param>
    ''' <param name="UIDs">UIDs to check</param>
    ''' <returns>Array of valid UIDs</returns>
    ''' <remarks></remarks>
    Public Shared Function GetValidUniqueIDs(ByVal prj As NetOffice.MSProjectApi.Project, ByVal UIDs() As Integer) As Integer()
        Dim i As Integer
        Dim ValidUIDs As New List(Of Integer)
        Dim ValidCount As Integer = 0

        ' Tasks.UniqueID throws for a UID not in the project, so the lookup itself is the
        ' existence test and its value is discarded. The function always returns an array, which
        ' is empty when UIDs is Nothing or no UID is valid.
        If UIDs IsNot Nothing Then
            For i = 0 To UBound(UIDs)
                Try
                    prj.Tasks.UniqueID(UIDs(i))
                    ValidUIDs.Add(UIDs(i))
                    ValidCount += 1
                Catch ex As Exception
                End Try
            Next
        End If

        Return ValidUIDs.ToArray()
    End Function

    ''' <summary>
    ''' Returns the UIDs that exist in the project and have the field identifier in the code field
    ''' </summary>
    ''' <param name="prj">Project Object</param>
    ''' <param name="UIDs">UIDs to check</param>
    ''' <param name="CodeField">Field Attribute Name</param>
    ''' <param name="FieldIdentifier">Field Attribute value</param>
    ''' <returns>Array of valid UIDs or nothing</returns>
    ''' <remarks></remarks>
    Public Shared Function GetValidUniqueIDs(ByVal prj As NetOffice.MSProjectApi.Project, ByVal UIDs() As Integer, ByVal CodeField As String, ByVal FieldIdentifier As String) As Integer()
        Dim i As Integer
        Dim ValidUIDs() As Integer = Nothing
        Dim ValidCount As Integer = 0

        If UIDs IsNot Nothing Then
            For i = 0 To UBound(UIDs)
                Try
                    ' The comparison ignores case and surrounding spaces. Any failure, including a
                    ' UID not in the project, drops that UID. The result is Nothing, not an empty
                    ' array, when nothing matches.
                    If Trim(prj.Tasks.UniqueID(UIDs(i)).GetField(prj.Application.FieldNameToFieldConstant(CodeField)).ToLower) = Trim(FieldIdentifier.ToLower) Then
                        ReDim Preserve ValidUIDs(ValidCount)
                        ValidUIDs(ValidCount) = UIDs(i)
                        ValidCount += 1
                    End If
                Catch ex As Exception
                End Try
            Next
        End If

        Return ValidUIDs
    End Function

    ''' <summary>
    ''' Returns the UIDs that do not exist in the project
    ''' </summary>
    ''' <param name="prj">Project Object</param>
    ''' <param name="UIDs">UIDs to check</param>
    ''' <returns>Array of invalid UIDs</returns>
    ''' <remarks></remarks>
    Public Shared Function GetInvalidUniqueIDs(ByVal prj As NetOffice.MSProjectApi.Project, ByVal UIDs() As Integer) As Integer()
        Dim i As Integer
        ' Starts as an empty array, so this overload returns an empty array, not Nothing, when
        ' every UID exists.
        Dim InvalidUIDs() As Integer = {}
        Dim InvalidCount As Integer = 0

        If UIDs IsNot Nothing Then
            For i = 0 To UBound(UIDs)
                Try
                    prj.Tasks.UniqueID(UIDs(i))
                Catch ex As Exception
                    ReDim Preserve InvalidUIDs(InvalidCount)
                    InvalidUIDs(InvalidCount) = UIDs(i)
                    InvalidCount += 1
                End Try
            Next
        End If

        Return InvalidUIDs
    End Function

    ''' <summary>
    ''' Returns the UIDs that do not exist in the project or do not have the field identifier in the code field
    ''' </summary>
    ''' <param name="prj">Project Object</param>
    ''' <param name="UIDs">UIDs to check</param>
    ''' <param name="CodeField">Field Attribute Name</param>
    ''' <param name="FieldIdentifier">Field Attribute value</param>
    ''' <returns>Array of invalid UIDs or nothing</returns>
    ''' <remarks></remarks>
    Public Shared Function GetInvalidUniqueIDs(ByVal prj As NetOffice.MSProjectApi.Project, ByVal UIDs() As Integer, ByVal CodeField As String, ByVal FieldIdentifier As String) As Integer()
        Dim i As Integer
        Dim InvalidUIDs() As Integer = Nothing
        Dim InvalidCount As Integer = 0

        If UIDs IsNot Nothing Then
            For i = 0 To UBound(UIDs)
                Try
                    ' A mismatch and a failure both count as invalid. Unlike the overload above,
                    ' the result is Nothing when every UID is valid.
                    If Trim(prj.Tasks.UniqueID(UIDs(i)).GetField(prj.Application.FieldNameToFieldConstant(CodeField)).ToLower) <> Trim(FieldIdentifier.ToLower) Then
                        ReDim Preserve InvalidUIDs(InvalidCount)
                        InvalidUIDs(InvalidCount) = UIDs(i)
                        InvalidCount += 1
                    End If
                Catch ex As Exception
                    ReDim Preserve InvalidUIDs(InvalidCount)
                    InvalidUIDs(InvalidCount) = UIDs(i)
                    InvalidCount += 1
                End Try
            Next
        End If

        Return InvalidUIDs
    End Function

    ''' <summary>
    ''' Returns the UIDs of the tasks selected in Microsoft Project
    ''' </summary>
    ''' <returns>Array of UIDs or nothing</returns>
    ''' <remarks></remarks>
    Public Shared Function GetSelectedTaskUniqueIDs() As Integer()
        Dim task As NetOffice.MSProjectApi.Task
        Dim prjApp As NetOffice.MSProjectApi.Application = GetMSProjectApp()
        Dim UIDs() As Integer = Nothing
        Dim i As Integer = 0

        Try
            For Each task In prjApp.ActiveSelection.Tasks
                ' Blank rows in a selection come back as Nothing and are skipped. After a failure,
                ' the UIDs collected so far are returned, or Nothing if there are none.
                If task IsNot Nothing Then
                    ReDim Preserve UIDs(i)
                    UIDs(i) = task.UniqueID
                    i += 1
                End If
            Next
        Catch ex As Exception
        End Try

        Return UIDs
    End Function

    ''' <summary>
    ''' Returns only the UIDs of tasks that are not milestones
    ''' </summary>
    ''' <param name="Prj">Project Object</param>
    ''' <param name="UIDs">UIDs to check</param>
    ''' <returns>Array of UIDs or nothing</returns>
    ''' <remarks></remarks>
    Public Shared Function ReturnNonMilestoneUIDs(ByVal Prj As NetOffice.MSProjectApi.Project, ByVal UIDs() As Integer) As Integer()
        Dim i As Integer
        Dim ReturnUIDs() As Integer = Nothing
        Dim ReturnCount As Integer = 0

        If UIDs IsNot Nothing Then
            For i = 0 To UBound(UIDs)
                ' There is no Try here: a UID not in the project throws to the caller, so pass
                ' only valid UIDs.
                If Prj.Tasks.UniqueID(UIDs(i)).Milestone = False Then
                    ReDim Preserve ReturnUIDs(ReturnCount)
                    ReturnUIDs(ReturnCount) = UIDs(i)
                    ReturnCount += 1
                End If
            Next
        End If

        Return ReturnUIDs
    End Function

    ''' <summary>
    ''' Returns only the UIDs of tasks that are milestones
    ''' </summary>
    ''' <param name="Prj">Project Object</param>
    ''' <param name="UIDs">UIDs to check</param>
    ''' <returns>Array of UIDs or nothing</returns>
    ''' <remarks></remarks>
    Public Shared Function ReturnMilestoneOnlyUIDs(ByVal Prj As NetOffice.MSProjectApi.Project, ByVal UIDs() As Integer) As Integer()
        Dim i As Integer
        Dim ReturnUIDs() As Integer = Nothing
        Dim ReturnCount As Integer = 0

        If UIDs IsNot Nothing Then
            For i = 0 To UBound(UIDs)
                ' A UID not in the project throws to the caller, as in ReturnNonMilestoneUIDs.
                If Prj.Tasks.UniqueID(UIDs(i)).Milestone Then
                    ReDim Preserve ReturnUIDs(ReturnCount)
                    ReturnUIDs(ReturnCount) = UIDs(i)
                    ReturnCount += 1
                End If
            Next
        End If

        Return ReturnUIDs
    End Function

    ''' <summary>
    ''' Gets the date for a particular date fields specified in MPP Application framework
    ''' </summary>
    ''' <param name="t">MS Project Task to get field from</param>
    ''' <param name="field">Date field to look at</param>
    ''' <returns>date filed that is returned or Date.Min value</returns>
    ''' <remarks></remarks>
    Public Shared Function GetTaskDate(ByVal t As NetOffice.MSProjectApi.Task, ByVal field As String) As Date

        ' The fallback depends on the field name. Any name containing "start" starts at
        ' DateTime.MaxValue; this includes EarlyStart, LateStart and the baseline starts. Every
        ' other name starts at DateTime.MinValue. An unknown field name or a failed read leaves
        ' that fallback in place, and it can never win a minimum-start search or a maximum-finish
        ' search.
        If field.ToLower.Contains("start") Then
            GetTaskDate = DateTime.MaxValue
        Else
            GetTaskDate = DateTime.MinValue
        End If

        Try
            ' The name is lowered first, so matching ignores case: "Start1" and "START1" read the
            ' same property. A name not listed here returns the fallback set above, and an
            ' exception while reading the property does the same.
            Select Case field.ToLower
                Case "start" : GetTaskDate = t.Start
                Case "start1" : GetTaskDate = t.Start1
                Case "start2" : GetTaskDate = t.Start2
                Case "start3" : GetTaskDate = t.Start3
                Case "start4" : GetTaskDate = t.Start4
                Case "start5" : GetTaskDate = t.Start5
                Case "start6" : GetTaskDate = t.Start6
                Case "start7" : GetTaskDate = t.Start7
                Case "start8" : GetTaskDate = t.Start8
                Case "start9" : GetTaskDate = t.Start9
                Case "start10" : GetTaskDate = t.Start10
                Case "baselinestart" : GetTaskDate = t.BaselineStart
                Case "baseline1start" : GetTaskDate = t.Baseline1Start
                Case "baseline2start" : GetTaskDate = t.Baseline2Start
                Case "baseline3start" : GetTaskDate = t.Baseline3Start
                Case "baseline4start" : GetTaskDate = t.Baseline4Start
                Case "baseline5start" : GetTaskDate = t.Baseline5Start
                Case "baseline6start" : GetTaskDate = t.Baseline6Start
                Case "baseline7start" : GetTaskDate = t.Baseline7Start
                Case "baseline8start" : GetTaskDate = t.Baseline8Start
                Case "baseline9start" : GetTaskDate = t.Baseline9Start
                Case "baseline10start" : GetTaskDate = t.Baseline10Start

                Case "finish" : GetTaskDate = t.Finish
                Case "finish1" : GetTaskDate = t.Finish1
                Case "finish2" : GetTaskDate = t.Finish2
                Case "finish3" : GetTaskDate = t.Finish3
                Case "finish4" : GetTaskDate = t.Finish4
                Case "finish5" : GetTaskDate = t.Finish5
                Case "finish6" : GetTaskDate = t.Finish6
                Case "finish7" : GetTaskDate = t.Finish7
                Case "finish8" : GetTaskDate = t.Finish8
                Case "finish9" : GetTaskDate = t.Finish9
                Case "finish10" : GetTaskDate = t.Finish10
                Case "baselinefinish" : GetTaskDate = t.BaselineFinish
                Case "baseline1finish" : GetTaskDate = t.Baseline1Finish
                Case "baseline2finish" : GetTaskDate = t.Baseline2Finish
                Case "baseline3finish" : GetTaskDate = t.Baseline3Finish
                Case "baseline4finish" : GetTaskDate = t.Baseline4Finish
                Case "baseline5finish" : GetTaskDate = t.Baseline5Finish
                Case "baseline6finish" : GetTaskDate = t.Baseline6Finish
                Case "baseline7finish" : GetTaskDate = t.Baseline7Finish
                Case "baseline8finish" : GetTaskDate = t.Baseline8Finish
                Case "baseline9finish" : GetTaskDate = t.Baseline9Finish
                Case "baseline10finish" : GetTaskDate = t.Baseline10Finish

                    'THE DATE PICKERS
                Case "date1" : GetTaskDate = t.Date1
                Case "date2" : GetTaskDate = t.Date2
                Case "date3" : GetTaskDate = t.Date3
                Case "date4" : GetTaskDate = t.Date4
                Case "date5" : GetTaskDate = t.Date5
                Case "date6" : GetTaskDate = t.Date6
                Case "date7" : GetTaskDate = t.Date7
                Case "date8" : GetTaskDate = t.Date8
                Case "date9" : GetTaskDate = t.Date9
                Case "date10" : GetTaskDate = t.Date10

                Case "deadline" : GetTaskDate = t.Deadline
                Case "earlystart" : GetTaskDate = t.EarlyStart
                Case "earlyfinish" : GetTaskDate = t.EarlyFinish
                Case "latestart" : GetTaskDate = t.LateStart
                Case "latefinish" : GetTaskDate = t.LateFinish
                Case "resume" : GetTaskDate = t.Resume
            End Select
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Returns the Status Date (also known as Current Date or Data Date) of the Microsfot
    ''' Project file that is active.
    ''' </summary>
    ''' <returns>The Status Date as a date.</returns>
    ''' <remarks></remarks>
    Public Shared Function GetActiveProjectStatusDate() As Date

        If ProjectIsOpen Then
            ' Returns DateTime.MinValue when no project is open.
            GetActiveProjectStatusDate = GetMSProjectApp.ActiveProject.StatusDate
        Else
            GetActiveProjectStatusDate = DateTime.MinValue
        End If

    End Function

    ''' <summary>
    ''' Returns the Category of the Project File If it exists.
    ''' Dim Cat as String = GetProjectCategory(prj)
    ''' </summary>
    ''' <param name="prj">A Project Object</param>
    ''' <returns>A string value of the project category.</returns>
    ''' <remarks></remarks>
    Public Shared Function GetProjectCategory(ByVal prj As NetOffice.MSProjectApi.Project) As String
        Dim objDocumentProperties As Object = Nothing
        Dim CategoryName As String = "Category"
        Try
            ' The document properties are read late-bound through reflection: Item("Category"),
            ' then Value. Any failure, including a missing property or a Nothing value, returns an
            ' empty string.
            objDocumentProperties = prj.BuiltinDocumentProperties
            Dim objAProperty As Object = objDocumentProperties.GetType().InvokeMember( _
                    "Item", System.Reflection.BindingFlags.GetProperty, Nothing, _
                    objDocumentProperties, New Object() {CategoryName})
            Return objAProperty.GetType().InvokeMember("Value", _
                    System.Reflection.BindingFlags.GetProperty, Nothing, _
                    objAProperty, New Object(-1) {}).ToString
        Catch
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Pass this method the current slide ID nad a PPT file and it will filter based on the UIDS referenced in the Shapes 
    ''' on the slide and the MSP Category referenced in the shapes on the slide.
    ''' </summary>
    ''' <param name="Pres">PPT active presentation object</param>
    ''' <param name="SlideID">Active Slide object ID</param>
    ''' <remarks></remarks>
    Public Shared Sub FilterProjectForItemsOnSlide(ByVal Pres As PowerPoint.Presentation, ByVal SlideID As Integer)

        Dim strCat As String = ""
        Dim TaskShapes() As PowerPoint.Shape
        Dim Shp As PowerPoint.Shape
        Dim i As Integer
        Dim strFilter As String = ""
        Dim Prj As NetOffice.MSProjectApi.Project
        Dim prjApp As NetOffice.MSProjectApi.Application

        'Get ActiveProject
        prjApp = GetActiveMSProjectInstance()
        ' GetActiveMSProjectInstance returns Nothing only when no WINPROJ process is running.
        If prjApp Is Nothing Then
            MsgBox("Microsoft Project is not open. Filter cannot be applied", MsgBoxStyle.Critical, "Presentation Professional")
            Return
        End If

        Prj = prjApp.ActiveProject

        'Get Array of Task Shapes
        TaskShapes = Task.GetOnlyMainTaskShapeArray(Pres, SlideID)

        'Null Check
        If TaskShapes Is Nothing Then

            'Alert User
            MsgBox("No task shapes exist on this slide. Filter cannot be applied.", MsgBoxStyle.Exclamation, "Presentation Professional")

            Return

        End If

        'Shapes Have Categories
        If Task.TaskShapesHaveCategories(Pres, SlideID) Then
            ' If the project has no Category, strCat stays empty and the category test in
            ' AddUIDsToFilterString is skipped, so every shape is used.
            strCat = GetProjectCategory(Prj)
        End If

        'Loop through array
        For i = 0 To UBound(TaskShapes)

            'Add UIDS
            AddUIDsToFilterString(TaskShapes(i), strFilter, strCat)

        Next

        'Trim last tab from End of String
        If strFilter.Length > 0 Then
            ' Every UID added is followed by a tab, so the last character is always a surplus tab.
            ' Example: UIDs 4 and 17 build "4<tab>17<tab>", which is trimmed to "4<tab>17".
            strFilter = Left(strFilter, strFilter.Length - 1)
        Else
            MsgBox("No shapes on this slide are linked to Micrsoft Project Items. Filter cannot be applied.", MsgBoxStyle.Exclamation, "Presentation Professional")
            Return
        End If

        Try

            'Activate Project Window
            prjApp.WindowActivate()

            'Apply Filter
            prjApp.SetAutoFilter("UniqueID", 2, , strFilter)

            'Select Beginning
            prjApp.SelectBeginning()

            'Set Focus back to MS Project
            Try
                ' A failure to bring the window forward is not treated as a filter failure, which
                ' is why it has its own Try.
                AppActivate(Prj.Name)
            Catch ex As Exception
            End Try

        Catch ex As Exception
            MsgBox("Filter could not be applied. This can sometimes occur because there is a selection in the entry bar of a task in Microsoft Project. Please try again.", MsgBoxStyle.Critical, "Presentation Professional")
        End Try


    End Sub

    ''' <summary>
    ''' Adds UIDs to filter string from shapes. When a category is passed only shapes
    ''' with that category are used.
    ''' </summary>
    ''' <param name="shp">Active Task Shape</param>
    ''' <param name="uidString">Existing and Returned Filter String</param>
    ''' <param name="catergory">Category the shape must have</param>
    ''' <remarks></remarks>
    Private Shared Sub AddUIDsToFilterString(ByVal shp As PowerPoint.Shape, ByRef uidString As String, Optional ByVal catergory As String = "")

        Dim i As Integer
        Dim UID() As Integer = Nothing

        'Get UIDs from Shape
        UID = Task.GetTaskShapeMSPReferenceUIDs(shp)

        'Add UIDs
        If Not UID Is Nothing Then
            ' With a category, a shape adds its UIDs only if its own category equals that
            ' category; without one, every shape adds its UIDs.
            If catergory <> "" Then
                If Task.GetTaskShapeMSPCategory(shp) = catergory Then


                    For i = 0 To UBound(UID)

                        ' A UID referenced by several shapes is added once per shape; duplicates
                        ' are not removed.
                        uidString = uidString & UID(i) & vbTab

                    Next
                End If
            Else
                For i = 0 To UBound(UID)

                    uidString = uidString & UID(i) & vbTab

                Next

            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns all of the tasks with a specific field identifier for the specified field name in the Ms Project Task view
    ''' </summary>
    ''' <param name="Prj">Microsot Project Project Object</param>
    ''' <param name="FieldName">The field atrribute name</param>
    ''' <param name="Value">The field identifier</param>
    ''' <returns>An array of interger values which represetns the UIDs that match the selection criteria</returns>
    ''' <remarks></remarks>
    Public Shared Function GetUIDsByField(ByVal Prj As NetOffice.MSProjectApi.Project, ByVal FieldName As String, ByVal Value As String) As Integer()

        Dim task As NetOffice.MSProjectApi.Task
        Dim UID() As Integer = Nothing
        Dim i As Integer = 0

        'Show All
        ShowAllTasks(Prj)

        'Up Performance
        OptimizeProjectStart(Prj)

        Try

            'Apply Filter
            Prj.Application.SetAutoFilter(FieldName, 2, , Value)

            'Select All
            Prj.Application.SelectAll()

            Try

                'Loop Through Selection
                For Each task In Prj.Application.ActiveSelection.Tasks
                    If task IsNot Nothing Then

                        ReDim Preserve UID(i)
                        UID(i) = task.UniqueID
                        i += 1

                    End If
                Next

            Catch ex As Exception
                'No Tasks Selected
                UID = Nothing
            End Try

            'Show All
            ShowAllTasks(Prj)

        Finally
                'Up Performance
                OptimizeProjectEnd(Prj)
        End Try

        Return UID

    End Function


    Private Shared Sub OptimizeProjectStart(ByVal prj As NetOffice.MSProjectApi.Project)
        ' Errors are swallowed so that a window or calculation failure does not stop the caller.
        Try
            prj.Application.ScreenUpdating = False
            prj.Application.WindowActivate(, , False)


            prj.Application.ScreenUpdating = False
            prj.Application.WindowActivate()


            prj.Application.ScreenUpdating = False
            prj.Application.Calculation = NetOffice.MSProjectApi.Enums.PjCalculation.pjManual
        Catch ex As Exception

        End Try

    End Sub


    Private Shared Sub OptimizeProjectEnd(ByVal prj As NetOffice.MSProjectApi.Project)
        Try
            prj.Application.Calculation = NetOffice.MSProjectApi.Enums.PjCalculation.pjAutomatic
            prj.Application.WindowActivate(, , False)
            prj.Application.ScreenUpdating = True
            prj.Application.WindowActivate()
            prj.Application.ScreenUpdating = True
            prj.Application.WindowActivate(, , False)
            prj.Application.ScreenUpdating = True
            prj.Application.WindowActivate()
        Catch ex As Exception

        End Try

    End Sub

    Private Shared Sub ShowAllTasks(ByVal prj As NetOffice.MSProjectApi.Project)

        'Verifiy Gantt Chart
        If Not ProjectInTaskView(prj, prj.CurrentView) Then
            'Move to Gantt Chart
            prj.Application.ViewApply("Gantt Chart")
        End If

        'Show All Tasks
        prj.Application.SummaryTasksShow(True)
        prj.Application.OutlineShowAllTasks()

        'Remove Groups
        prj.Application.GroupApply("No Group")
        'Remove Filters
        prj.Application.FilterApply("All Tasks")

    End Sub

    Private Shared Function ProjectInTaskView(ByVal prj As NetOffice.MSProjectApi.Project, ByVal viewName As String) As Boolean

        Dim InTaskView As Boolean
        Dim taskViewName As String

        For Each taskViewName In prj.TaskViewList

            If viewName = taskViewName Then
                InTaskView = True
                Exit For
            End If

        Next

        If InTaskView Then
            Return True
        Else
            Return False
        End If

    End Function

#Region "Hammock Activity Tasks"

    ''' <summary>
    ''' Returns True when at least one UID that exists in Prj has PercentComplete above 0. UIDs must
    ''' not be Nothing, because UIDs.Length is read before any check and And evaluates both sides.
    ''' </summary>
    Public Shared Function HasHammockStarted(ByVal UIDs() As Integer, ByVal Prj As NetOffice.MSProjectApi.Project) As Boolean
        Dim IsHammockStarted As Boolean = False

        If UIDs.Length > 0 And Prj IsNot Nothing Then

            ' Unknown UIDs are dropped first, so the Tasks.UniqueID lookups below only see UIDs
            ' that resolve.
            UIDs = GetValidUniqueIDs(Prj, UIDs)


            ' GetValidUniqueIDs always returns an array, never Nothing, so the length test is the
            ' one that decides.
            If UIDs IsNot Nothing And UIDs.Length > 0 Then


                Dim tasks As New List(Of NetOffice.MSProjectApi.Task)
                UIDs.ToList().ForEach(Sub(id) tasks.Add(Prj.Tasks.UniqueID(id)))

                IsHammockStarted = tasks.Any(Function(t) t.PercentComplete > 0)

            End If

        End If

        Return IsHammockStarted


    End Function


    ''' <summary>
    ''' Returns True only when every UID that exists in Prj is 100% complete. When none exist, the
    ''' guards below leave the result False rather than letting All return True for an empty list.
    ''' </summary>
    Public Shared Function HasHammockFinished(ByVal UIDs() As Integer, ByVal Prj As NetOffice.MSProjectApi.Project) As Boolean
        Dim IsHammockFinished As Boolean = False

        If UIDs.Length > 0 And Prj IsNot Nothing Then

            UIDs = GetValidUniqueIDs(Prj, UIDs)


            If UIDs IsNot Nothing And UIDs.Length > 0 Then


                Dim tasks As New List(Of NetOffice.MSProjectApi.Task)
                UIDs.ToList().ForEach(Sub(id) tasks.Add(Prj.Tasks.UniqueID(id)))

                IsHammockFinished = tasks.All(Function(t) t.PercentComplete = 100)


            End If

        End If

        Return IsHammockFinished

    End Function

#End Region

#End Region


#Region "String Splitting"

    ''' <summary>
    ''' Takes a string of dates fields seperated by a slash ("/") and returns
    ''' the array of strings that compromises an array of date fields.
    ''' Dim DateFields() as String = GetDateFields(DateFieldsString)
    ''' </summary>
    ''' <param name="DateFieldString">The string of date fields seperated by slashes.</param>
    ''' <returns>An array of date fields.</returns>
    ''' <remarks></remarks>
    Public Shared Function GetDateFields(ByVal DateFieldString As String) As String()

        ' A blank or Nothing value becomes "Start/Finish", so the result always has at least one
        ' entry; "Start/Finish" splits into {"Start", "Finish"}.
        If String.IsNullOrWhiteSpace(DateFieldString) Then
            DateFieldString = "Start/Finish"
        End If

        GetDateFields = Split(DateFieldString, "/")

    End Function

#End Region

#Region "Working with Percent Complete"

    Public Shared Function GetPjPercentCompleteFieldFromString(ByVal pctCompleteField As String) As FentaLin.PjPercentCompleteField
        If Not String.IsNullOrWhiteSpace(pctCompleteField) Then
            ' The match ignores case. A non-blank name not listed here returns the enum's zero
            ' value, because the function result is never assigned.
            Select Case pctCompleteField.ToLower
                Case "% complete"
                    GetPjPercentCompleteFieldFromString = PjPercentCompleteField.PctComplete
                Case "physical % complete"
                    GetPjPercentCompleteFieldFromString = PjPercentCompleteField.PhysicalPctComplete
                Case "% work complete"
                    GetPjPercentCompleteFieldFromString = PjPercentCompleteField.PctWorkComplete
                Case "number1"
                    GetPjPercentCompleteFieldFromString = PjPercentCompleteField.Number1
                Case "number2"
                    GetPjPercentCompleteFieldFromString = PjPercentCompleteField.Number2
                Case "number3"
                    GetPjPercentCompleteFieldFromString = PjPercentCompleteField.Number3
                Case "number4"
                    GetPjPercentCompleteFieldFromString = PjPercentCompleteField.Number4
                Case "number5"
                    GetPjPercentCompleteFieldFromString = PjPercentCompleteField.Number5
                Case "number6"
                    GetPjPercentCompleteFieldFromString = PjPercentCompleteField.Number6
                Case "number7"
                    GetPjPercentCompleteFieldFromString = PjPercentCompleteField.Number7
                Case "number8"
                    GetPjPercentCompleteFieldFromString = PjPercentCompleteField.Number8
                Case "number9"
                    GetPjPercentCompleteFieldFromString = PjPercentCompleteField.Number9
                Case "number10"
                    GetPjPercentCompleteFieldFromString = PjPercentCompleteField.Number10
                Case "number11"
                    GetPjPercentCompleteFieldFromString = PjPercentCompleteField.Number11
                Case "number12"
                    GetPjPercentCompleteFieldFromString = PjPercentCompleteField.Number12
                Case "number13"
                    GetPjPercentCompleteFieldFromString = PjPercentCompleteField.Number13
                Case "number14"
                    GetPjPercentCompleteFieldFromString = PjPercentCompleteField.Number14
                Case "number15"
                    GetPjPercentCompleteFieldFromString = PjPercentCompleteField.Number15
                Case "number16"
                    GetPjPercentCompleteFieldFromString = PjPercentCompleteField.Number16
                Case "number17"
                    GetPjPercentCompleteFieldFromString = PjPercentCompleteField.Number17
                Case "number18"
                    GetPjPercentCompleteFieldFromString = PjPercentCompleteField.Number18
                Case "number19"
                    GetPjPercentCompleteFieldFromString = PjPercentCompleteField.Number19
                Case "number20"
                    GetPjPercentCompleteFieldFromString = PjPercentCompleteField.Number20
            End Select
        Else
            ' A blank name gives PercentComplete.
            Return PjPercentCompleteField.PctComplete
        End If
    End Function

#Region "Hammock Activity Tasks"
    ''' <summary>
    ''' Returns the duration-weighted percent complete of the tasks in UIDs, as an Integer from 0 to
    ''' 100. UIDs must not be Nothing, because UIDs.Any is called on it before any check, and And
    ''' evaluates both sides.
    ''' </summary>
    Public Shared Function GetHammockPercentComplete(ByVal UIDs() As Integer, ByVal Prj As NetOffice.MSProjectApi.Project, ByVal PctCompleteField As PjPercentCompleteField) As Integer
        Dim HammockComplete As Integer
        Dim intOverallDurationInMinutes As Integer
        Dim intCompletedDurationInMinutes As Integer
        Dim dblHammockPercent As Double

        If UIDs.Any And Prj IsNot Nothing Then

            For i = 0 To UIDs.Length - 1

                Try
                    ' A UID not in the project throws here and adds nothing to either total.
                    Dim t As NetOffice.MSProjectApi.Task = Prj.Tasks.UniqueID(UIDs(i))
                    Dim scheduledDurationInMinutes As Integer

                    If t.Duration <> 0 Then
                        scheduledDurationInMinutes = t.ScheduledDuration
                    Else
                        ' A zero-duration task still counts, with a weight of 480 minutes, so a
                        ' finished milestone moves the result.
                        scheduledDurationInMinutes = 480
                    End If

                    intOverallDurationInMinutes = intOverallDurationInMinutes + scheduledDurationInMinutes

                    Dim taskPercentComplete As Double = MSProjectUtilities.GetTaskPercentComplete(t, PctCompleteField) / 100
                    ' Adding a Double to an Integer rounds each task's completed minutes to a
                    ' whole number. Example: a 960-minute task at 50% adds 960 to the overall
                    ' total and 480 to the completed total; a zero-duration task at 100% adds 480
                    ' to both, giving 960 of 1440.
                    intCompletedDurationInMinutes = intCompletedDurationInMinutes + scheduledDurationInMinutes * taskPercentComplete

                Catch ex As Exception

                End Try

            Next

            'return percent complete
            If intOverallDurationInMinutes > 0 Then
                ' Continuing the example, 960 / 1440 * 100 = 66.67. When no task could be read,
                ' the overall total stays 0, the division is skipped, and the result is 0.
                dblHammockPercent = CDbl(intCompletedDurationInMinutes) / CDbl(intOverallDurationInMinutes) * 100
            End If

            ' CType to Integer rounds to the nearest whole number, with halves going to the even
            ' number, so 66.67 becomes 67.
            HammockComplete = CType(dblHammockPercent, Integer)
        Else
            Return 0
        End If

        Return HammockComplete
    End Function
#End Region

    Public Shared Function GetTaskPercentComplete(ByVal UID As Integer, ByVal prj As NetOffice.MSProjectApi.Project, ByVal PctCompleteField As PjPercentCompleteField) As Integer


        ' Returns 0 when prj is Nothing or the UID is not in the project; otherwise the value is
        ' rounded to an Integer.
        If prj Is Nothing Then
            Return 0
        End If

        'Get Task
        Dim tskObject As NetOffice.MSProjectApi.Task = Nothing
        Try
            tskObject = prj.Tasks.UniqueID(UID)
        Catch ex As Exception
            Return 0
        End Try

        'Get Task Percent Complete
        Return CType(MSProjectUtilities.GetTaskPercentComplete(tskObject, PctCompleteField), Integer)

    End Function

#End Region

#Region "Typning"
    ''' <summary>
    ''' Gets The Most recent or Available Ms Project Instance
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>A return value of nothing occurs if Microsoft Project is not running</remarks>
    Public Shared Function GetActiveMSProjectInstance() As NetOffice.MSProjectApi.Application
        'Get Active Instance
        If Process.GetProcessesByName("WINPROJ").Length = 0 Then
            Return Nothing
        Else
            Return New NetOffice.MSProjectApi.Application
        End If
    End Function

#End Region

End Class
