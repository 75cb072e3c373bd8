' Builds and runs a PowerPoint ribbon for timeline and task tools. During Load it creates menu
' buttons in code, binds them to WithEvents fields, fills the legend type and shape dropdowns and
' sets whether the license-key button is visible. Most click handlers first pass the
' IsCyraVikIsOkayToUse gate. Handlers that change slides usually also pass
' OldVersionConverter.OldVersionConverted, and many then call StartNewUndoEntry before handing the
' active presentation and slide to helpers such as Task, Timeline and GanttFormatter. Forms are
' either shared modeless instances kept in Globals.PresentationPro.UserForms and recreated once
' disposed, or one-off dialogs disposed after showing. Task panes are looked up per presentation
' and toggled.
Imports System.IO
Imports FentaLin
Imports CyraVik.Common.Extensions
Imports CyraVik.Common.Forms
Imports CyraVik.Common.Forms.Views
Imports CyraVik.Common.Framework
Imports CyraVik.Common.FileServices.Framework
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Ribbon
Imports Prism.Services.Dialogs
Imports CyraVik.Common.TextServices
Imports CyraVik.Common
Imports CyraVik.Common.TextServices.Framework
Imports System.Threading

Public Class PresentationProRibbon
    ''' <summary>
    ''' Each button is either taken from a designer split button or built in code during Load.
    ''' Because the fields are WithEvents, assigning an instance attaches functions_Click through
    ''' its Handles clause. Until Load assigns a field it stays Nothing and raises no clicks.
    ''' </summary>
    Private WithEvents _easyImport As RibbonButton
    Private WithEvents _advancedImport As RibbonButton
    Private WithEvents _addNewTask As RibbonButton
    Private WithEvents _editExitingTask As RibbonButton
    Private WithEvents _showUpdateOptions As RibbonButton
    Private WithEvents _enterLicense As RibbonButton
    Private WithEvents _evenVerticalSpacing As RibbonButton
    Private WithEvents _updateTasksToLegendStyles As RibbonButton
    Private WithEvents _addDates As RibbonButton
    Private WithEvents _addStatusDate As RibbonButton
    Private WithEvents _addDependencyLinks As RibbonButton
    Private WithEvents _alignSelectedShapes As RibbonButton
    Private WithEvents _unalignSelectedShapes As RibbonButton
    Private WithEvents _unLinkFromMSProject As RibbonButton
    Private WithEvents _convertToStartMilestone As RibbonButton
    Private WithEvents _convertToFinishMilestone As RibbonButton
    Private WithEvents _convertToTask As RibbonButton
    Private WithEvents _convertToSummary As RibbonButton
    Private WithEvents _sortShapesByStartDate As RibbonButton
    Private WithEvents _sortShapesByFinishDate As RibbonButton
    Private WithEvents _markAllProgressOnTrack As RibbonButton
    Private WithEvents _markSelectedProgressOnTrack As RibbonButton
    Private WithEvents _freezeSelectedShapes As RibbonButton
    Private WithEvents _unfreezeSelectedShapes As RibbonButton
    Private WithEvents _overrideTaskTypes As RibbonButton


    Private _taskPaneOpenings As Integer

#Region "Old Version PPT and new version PPT ribbons"


    ''' <summary>
    ''' One dispatcher serves all WithEvents buttons by comparing the sender's Name with each
    ''' field's Name. Every button built in code therefore needs a distinct Name, or the first
    ''' matching Case wins. Paired Cases share a helper and differ only by a Boolean: for example,
    ''' the start-milestone button calls ConvertToMilestoneClick(False) and the finish one passes
    ''' True.
    ''' </summary>
    Private Sub functions_Click(sender As Object, e As RibbonControlEventArgs) Handles _
            _easyImport.Click,
            _advancedImport.Click,
            _addNewTask.Click,
            _convertToTask.Click,
            _convertToSummary.Click,
            _convertToStartMilestone.Click,
            _convertToFinishMilestone.Click,
            _editExitingTask.Click,
            _showUpdateOptions.Click,
            _evenVerticalSpacing.Click,
            _updateTasksToLegendStyles.Click,
            _addDates.Click,
            _addStatusDate.Click,
            _addDependencyLinks.Click,
            _alignSelectedShapes.Click,
            _unalignSelectedShapes.Click,
            _unLinkFromMSProject.Click,
            _sortShapesByStartDate.Click,
            _sortShapesByFinishDate.Click,
            _markAllProgressOnTrack.Click,
            _markSelectedProgressOnTrack.Click,
            _freezeSelectedShapes.Click,
            _unfreezeSelectedShapes.Click,
            _overrideTaskTypes.Click
        ' Both gates must pass before any action runs. When OldVersionConverted returns False, the
        ' click is dropped without any message from this handler.
        If IsCyraVikIsOkayToUse() Then
            If OldVersionConverter.OldVersionConverted() = False Then
                Exit Sub
            End If
            ' sender is typed Object, so Name is resolved late-bound at run time.
            Dim Name As String = sender.Name
            Select Case Name
                Case _advancedImport.Name
                    AdvancedImportButtonClick()
                Case _addNewTask.Name
                    ManuallyAddNewTaskButtonClick()
                Case _editExitingTask.Name
                    ManuallyEditExistingTaskButtonClick()
                Case _updateTasksToLegendStyles.Name
                    MatchLegendsButtonClick()
                Case _showUpdateOptions.Name
                    ShowUpdateOptionsButtonClick()
                Case _evenVerticalSpacing.Name
                    EvenVerticalSpacingButtonClick()
                Case _addDates.Name
                    AddDatesButtonClick()
                Case _addStatusDate.Name
                    AddStatusDateButtonClick()
                Case _addDependencyLinks.Name
                    AddDependencyLinksButtonClick()
                Case _alignSelectedShapes.Name
                    AlignShapesButtonClick()
                Case _unalignSelectedShapes.Name
                    UnAlignShapesButtonClick()
                Case _unLinkFromMSProject.Name
                    UnlinkShapesFromMSProject()
                Case _convertToStartMilestone.Name
                    ConvertToMilestoneClick(False)
                Case _convertToFinishMilestone.Name
                    ConvertToMilestoneClick(True)
                Case _convertToTask.Name
                    ConvertToTaskOrSummaryClick(True)
                Case _convertToSummary.Name
                    ConvertToTaskOrSummaryClick(False)
                Case _sortShapesByStartDate.Name
                    SortShapes(False)
                Case _sortShapesByFinishDate.Name
                    SortShapes(True)
                Case _markAllProgressOnTrack.Name
                    MarkProgressOnTrack(True)
                Case _markSelectedProgressOnTrack.Name
                    MarkProgressOnTrack(False)
                Case _freezeSelectedShapes.Name
                    SetSelectedShapesFreezeState(True)
                Case _unfreezeSelectedShapes.Name
                    SetSelectedShapesFreezeState(False)
                Case _overrideTaskTypes.Name
                    OverrideTaskTypes()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Reuses one modeless import form held in UserForms. A form shown with Show is disposed when
    ''' closed, so the IsDisposed check builds a fresh instance instead of showing the dead one.
    ''' BringToFront raises the form if it was already open behind the PowerPoint window.
    ''' </summary>
    Private Sub AdvancedImportButtonClick()
        If Globals.PresentationPro.UserForms.AdvancedImportForm.IsDisposed Then
            Globals.PresentationPro.UserForms.AdvancedImportForm = New frmAdvancedMSPImport
        End If
        Globals.PresentationPro.UserForms.AdvancedImportForm.Show(PresentationPro.PPTWindow)
        Globals.PresentationPro.UserForms.AdvancedImportForm.BringToFront()
    End Sub

    ''' <summary>
    ''' Toggles the task pane that belongs to the active presentation, matched by reference to
    ''' GetActivePpt. When no pane matches, the click does nothing.
    ''' </summary>
    Private Sub ManuallyAddNewTaskButtonClick()
        Dim taskTools As TaskToolsTaskPane = ( From x As TaskToolsTaskPane
            In Globals.PresentationPro.TaskTools
        Where _
            x.Presentation Is PPTUtilities.GetActivePpt()).FirstOrDefault
        If (taskTools IsNot Nothing) Then
            If (taskTools.Pane.Visible = False) Then
                ' Clears ExistingTask so the pane opens with no task attached, unlike the edit
                ' path, which assigns the selected shape.
                taskTools.TaskTools.TaskToolsWPF.ExistingTask = Nothing
                ' Width is scaled by ScalePct and rounded by CInt: for example, 320 × 1.25 gives
                ' 400, and at 1.0 it stays 320.
                taskTools.Pane.Width = CInt(320*Globals.PresentationPro.ScalePct)
                taskTools.Pane.Visible = True
            Else
                taskTools.Pane.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' The edit path requires a timeline on the active slide and a single editable selected shape.
    ''' That shape is handed to the same task pane the add path uses.
    ''' </summary>
    Private Sub ManuallyEditExistingTaskButtonClick()
        If Timeline.ReturnTimelineObject(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID()) Is Nothing = False Then
            Dim selShapeRange As Microsoft.Office.Interop.PowerPoint.ShapeRange = ShapeUtilities.GetSelectedShapes()

            ' Reading Count throws when there is no usable selection, so the Catch acts as the
            ' no-selection branch rather than reporting an error.
            Try
                If selShapeRange.Count > 1 Then
                    MsgBox("You can only select one task shape at a time to edit. Please select one task and then try again.", vbOKOnly + vbExclamation, "Presentation Professional")
                    Exit Sub
                End If
            Catch ex As Exception
                MsgBox("You did not select a task shape. please select a task shape to edit and then try again", vbOKOnly + vbExclamation, "Presentation Professional")
                Exit Sub
            End Try

            ' TaskShapeIsEditable decides which shapes qualify; as the message says, reference
            ' shapes are refused and the main task must be picked instead.
            If Task.TaskShapeIsEditable(selShapeRange.Item(1)) = False Then
                MsgBox("You cannot edit that shape. If the shape you are trying to edit is a reference shape then select the main task and try again.", vbOKOnly + vbExclamation, "Presentation Professional")
                Exit Sub
            End If

            Dim taskTools As TaskToolsTaskPane = ( From x As TaskToolsTaskPane
                In Globals.PresentationPro.TaskTools
             Where _
                x.Presentation Is PPTUtilities.GetActivePpt()).FirstOrDefault
            If (taskTools IsNot Nothing) Then
                ' If the pane is already open, the click only hides it and the current selection
                ' is not passed in.
                If (taskTools.Pane.Visible = False) Then
                    taskTools.TaskTools.TaskToolsWPF.ExistingTask = selShapeRange.Item(1)
                    taskTools.Pane.Width = CInt(320*Globals.PresentationPro.ScalePct)
                    taskTools.Pane.Visible = True
                Else
                    taskTools.Pane.Visible = False
                End If
            End If
        Else
            MsgBox("You can not edit a task if a timeline does not exist on the page.", vbOKOnly + vbExclamation, "Presentation Professional")
        End If
    End Sub

    Private Sub MatchLegendsButtonClick()
        ' StartNewUndoEntry makes PowerPoint group the following changes into one undo step, so a
        ' single undo reverts both the task restyling and the timeline legend update.
        Globals.PresentationPro.PPTApp.StartNewUndoEntry()
        Task.MatchTasksToLegendStyles(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID())
        Timeline.MatchTimelineLegend(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID)
    End Sub

    ''' <summary>
    ''' Picks the updater form by whether task shapes carry categories: the multi-project form when
    ''' they do, the single-project one otherwise. Either form is disposed as soon as ShowCenteredIn
    ''' returns.
    ''' </summary>
    Private Sub ShowUpdateOptionsButtonClick()
        If Timeline.ReturnTimelineObject(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID()) Is Nothing = False Then
            If Task.TaskShapesHaveCategories(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID) Then
                Dim f As New frmAdvancedMultiProjectUpdater
                f.ShowCenteredIn(PresentationPro.PPTWindow, True)
                f.Dispose()
            Else
                Dim f As New frmAdvancedUpdater
                f.ShowCenteredIn(PresentationPro.PPTWindow, True)
                f.Dispose()
            End If
        Else
            MsgBox("You can not update task dates if a timeline does not exist on the page.", vbOKOnly + vbExclamation, "Presentation Professional")
        End If
    End Sub

    ''' <summary>
    ''' Spacing runs down to the end of the timeline grid on the active slide, all as one undo step.
    ''' </summary>
    Private Sub EvenVerticalSpacingButtonClick()
        Globals.PresentationPro.PPTApp.StartNewUndoEntry()
        Task.EvenVertialSpacingToTheEndOfTimelineGrid(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID())
    End Sub

    ''' <summary>
    ''' Follows the same reuse-or-recreate pattern as the import form, but is shown centred with the
    ''' flag False. The instance stays in UserForms after this returns.
    ''' </summary>
    Private Sub AddDatesButtonClick()
        If Globals.PresentationPro.UserForms.AddOrRemoveDatesForm.IsDisposed Then
            Globals.PresentationPro.UserForms.AddOrRemoveDatesForm = New frmAddOrRemoveDates
        End If
        Globals.PresentationPro.UserForms.AddOrRemoveDatesForm.ShowCenteredIn(PresentationPro.PPTWindow, False)
        Globals.PresentationPro.UserForms.AddOrRemoveDatesForm.BringToFront()
    End Sub

    ''' <summary>
    ''' Shares the reuse-or-recreate pattern of AddDatesButtonClick, using its own stored instance.
    ''' </summary>
    Private Sub AddDependencyLinksButtonClick()
        If Globals.PresentationPro.UserForms.DependencyLinksForm.IsDisposed Then
            Globals.PresentationPro.UserForms.DependencyLinksForm = New frmDependencyLinks
        End If
        Globals.PresentationPro.UserForms.DependencyLinksForm.ShowCenteredIn(PresentationPro.PPTWindow, False)
        Globals.PresentationPro.UserForms.DependencyLinksForm.BringToFront()
    End Sub

    ''' <summary>
    ''' Called only from the gallery handler, which has already run CleanTaskShapes on the slide.
    ''' </summary>
    Private Sub ChangeGanttLineColorClick()
        GanttFormatter.ColorAllGanttLines(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID())
    End Sub

    Private Sub UnlinkShapesFromMSProject()
        Task.UnlinkSelectedTaskShapesFromMSProject()
    End Sub

    ''' <summary>
    ''' Needs at least two main task shapes; GetOnlySelectedMainTaskShapeRange filters the
    ''' selection. A Nothing result and a one-shape range both show the same message. The undo entry
    ''' is opened only once a plane is actually going to be created.
    ''' </summary>
    Private Sub AlignShapesButtonClick()
        Dim selTaskShapes As Microsoft.Office.Interop.PowerPoint.ShapeRange = Task.GetOnlySelectedMainTaskShapeRange()
        If selTaskShapes Is Nothing = False Then
            If selTaskShapes.Count > 1 Then
                Globals.PresentationPro.PPTApp.StartNewUndoEntry()
                Dim NewPlane As New TaskShapePlane(selTaskShapes)
                NewPlane.CreatePlane()
            Else
                MsgBox("No shapes are selected. Please select a group of shapes and try again.", vbOKOnly + vbExclamation, "Presentation Professional")
            End If
        Else
            MsgBox("No shapes are selected. Please select a group of shapes and try again.", vbOKOnly + vbExclamation, "Presentation Professional")
        End If
    End Sub

    ''' <summary>
    ''' Removes the selected shapes from whatever planes they belong to, as one undo step.
    ''' </summary>
    Private Sub UnAlignShapesButtonClick()
        Globals.PresentationPro.PPTApp.StartNewUndoEntry()
        TaskShapePlane.RemoveSelectedShapesFromPlanes()
    End Sub

    ''' <summary>
    ''' finish picks the date the milestone uses: False for start and True for finish, matching the
    ''' two menu buttons.
    ''' </summary>
    Private Sub ConvertToMilestoneClick(finish As Boolean)
        Globals.PresentationPro.PPTApp.StartNewUndoEntry()
        Task.ConvertSelectedTaskShapesToStartOrFinishMilestones(finish)
    End Sub

    ''' <summary>
    ''' convertToTask True turns the selected milestones into tasks; False turns them into
    ''' summaries.
    ''' </summary>
    Private Sub ConvertToTaskOrSummaryClick(convertToTask As Boolean)
        Globals.PresentationPro.PPTApp.StartNewUndoEntry()
        Task.ConvertSelectedMilestoneShapesTasksOrSummaries(convertToTask)
    End Sub

    ''' <summary>
    ''' finishDate False orders by start date and True by finish date; as the button tooltips state,
    ''' aligned shapes stay aligned.
    ''' </summary>
    Private Sub SortShapes(finishDate As Boolean)
        Globals.PresentationPro.PPTApp.StartNewUndoEntry()
        Task.OrderShapePlanesby(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID, finishDate)
    End Sub

    ''' <summary>
    ''' allTasks True covers every task on the slide and False only the selection.
    ''' ForceProgressBarsToStatusLine returns False when the slide has no status line, which is the
    ''' case reported here.
    ''' </summary>
    Private Sub MarkProgressOnTrack(allTasks As Boolean)
        Globals.PresentationPro.PPTApp.StartNewUndoEntry()
        If ProgressBar.ForceProgressBarsToStatusLine(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID(), allTasks) = False Then
            MsgBox("A status line shape needs to exist on this page to mark progress bars on track.", vbOKOnly + vbExclamation,
                "BRASATEC Presentation Professional.")
        End If
    End Sub

    ''' <summary>
    ''' state True freezes the selected shapes and False unfreezes them, as one undo step.
    ''' </summary>
    Private Sub SetSelectedShapesFreezeState(state As Boolean)
        Globals.PresentationPro.PPTApp.StartNewUndoEntry()
        Task.SetSelectedShapesFrozenState(state)
    End Sub

    ''' <summary>
    ''' Unlike the stored forms above, each click constructs a fresh override form.
    ''' </summary>
    Private Sub OverrideTaskTypes()
        Dim f As New frmUpdateTaskTypes
        f.ShowCenteredIn(PresentationPro.PPTWindow, False)
    End Sub

#End Region


    ''' <summary>
    ''' Load order matters. The Load*Buttons calls must assign the WithEvents fields before any
    ''' click can reach functions_Click. PopulateLegendTypes must fill cboLegendType before Items(0)
    ''' is read.
    ''' </summary>
    Private Sub TimelinesProRibbon_Load(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonUIEventArgs) Handles MyBase.Load
        LoadTaskToolButtons()
        LoadUpdateToolButtons()
        LoadAdditionalToolsButtons()
        LoadAlignmentToolsButtons()
        LoadSortingToolsButtons()
        PopulateLegendTypes()
        ' Selects the first built-in legend type, then calls the TextChanged handler directly with
        ' Nothing arguments so cboLegendShape is filled for it. If LegendTypesArray were empty,
        ' Items(0) would be the custom-entry item and the name prompt would open during load.
        cboLegendType.Text = cboLegendType.Items(0).Label
        cboLegendType_TextChanged(Nothing, Nothing)
        ' Starts in text mode: size clicks change font size and Bump receives True until
        ' chkMoveShape is chosen.
        chkMoveShapeText.Checked = True
        ' Shows or hides the license-key button based on the stored key.
        CheckForLicenseKey()
    End Sub

#Region "Ribbon Tools"

    ''' <summary>
    ''' Rebuilds the template dropdown from GetSettingsTemplates, keeping the existing items when
    ''' that returns Nothing. Labels drop folder and extension: a path ending in Blue.json becomes
    ''' Blue, which cboSettingsTemplate_TextChanged turns back into a file name.
    ''' </summary>
    Public Sub LoadSettingsTemplates()
        Dim templateFiles() As String = SettingsTemplate.GetSettingsTemplates()
        If templateFiles IsNot Nothing Then
            cboSettingsTemplate.Items.Clear()
            For i As Integer = 0 To UBound(templateFiles)
                Dim newItem As RibbonDropDownItem = Factory.CreateRibbonDropDownItem
                newItem.Label = Path.GetFileNameWithoutExtension(templateFiles(i))
                cboSettingsTemplate.Items.Add(newItem)
            Next
        End If

    End Sub


#Region "Task Tools"

    ''' <summary>
    ''' Items are taken from the designer split button by position: index 0 opens the advanced
    ''' import and index 1 adds a task. Reordering them in the designer swaps the actions.
    ''' </summary>
    Private Sub LoadTaskToolButtons()
        _advancedImport = CType(spltImportOrAddTasks.Items(0), RibbonButton)
        _addNewTask = CType(spltImportOrAddTasks.Items(1), RibbonButton)
    End Sub

    ''' <summary>
    ''' By position: index 0 matches legend styles, 1 shows update options and 2 edits the selected
    ''' task.
    ''' </summary>
    Private Sub LoadUpdateToolButtons()
        _updateTasksToLegendStyles = CType(spltBtnUpdateOptions.Items(0), RibbonButton)
        _showUpdateOptions = CType(spltBtnUpdateOptions.Items(1), RibbonButton)
        _editExitingTask = CType(spltBtnUpdateOptions.Items(2), RibbonButton)
    End Sub

    ''' <summary>
    ''' Builds the additional-tools menu in code, then binds fields by index, so every position
    ''' depends on the Add order. The order is: 0 status submenu, 1 dates, 2 dependency links, 3
    ''' unlink, 4 milestone submenu, 5 task/summary submenu, 6 override. These indexes assume
    ''' menuAdditionalTools is empty when the method starts. Any earlier item would shift them, and
    ''' the CType to RibbonButton would then fail on a submenu.
    ''' </summary>
    Private Sub LoadAdditionalToolsButtons()

        ' The status submenu holds three buttons, which are read back by position once it is
        ' populated.
        Dim menuStatusTool As RibbonMenu = CreateNewRibbonMenu(
            MenuName:="menuStatusDateTools",
            OfficeImageID:="CalendarInsert", Size:=RibbonControlSize.RibbonControlSizeRegular,
            MenuLable:="Status Date Tools")


        menuStatusTool.Items.Add(CreateNewRibbonButton(ButtonName:="btnAddStatusDate", ButtonLable:="Add Status Line",
                                                       OfficeImageID:="CalendarInsert", Size:=RibbonControlSize.RibbonControlSizeRegular,
                                                       ToolTip:="this button will open the status line tools form"))
        menuStatusTool.Items.Add(CreateNewRibbonButton(ButtonName:="btnMarkAllOnTrack", ButtonLable:="Mark All Progress Bars On Track",
                                                       OfficeImageID:="RightArrow2", Size:=RibbonControlSize.RibbonControlSizeRegular,
                                                       ToolTip:="this button will push the progress bar (if it exists) of all tasks up to the current status date"))
        menuStatusTool.Items.Add(CreateNewRibbonButton(ButtonName:="btnMarkSelectedOnTrack", ButtonLable:="Mark Selected Progress Bars On Track",
                                                       OfficeImageID:="RightArrow2", Size:=RibbonControlSize.RibbonControlSizeRegular,
                                                       ToolTip:="this button will push the progress bar (if it exists) of selected tasks up to the current status date"))

        menuAdditionalTools.Items.Add(menuStatusTool)
        menuAdditionalTools.Items.Add(CreateNewRibbonButton(ButtonName:="btnAddDates", ButtonLable:="Add Dates to Selected Shapes",
                                                            OfficeImageID:="HeaderFooterCurrentDate", Size:=RibbonControlSize.RibbonControlSizeRegular,
                                                            ToolTip:="This button will open a form that will allow you to add dates to selected task shapes on the slide."))

        menuAdditionalTools.Items.Add(CreateNewRibbonButton(ButtonName:="btnAddDependencyLinks", ButtonLable:="Add Dependency Links",
                                                            OfficeImageID:="ShapeElbowConnectorArrow", Size:=RibbonControlSize.RibbonControlSizeRegular,
                                                            ToolTip:="This button will open a form that will allow you to add depencency links to task shapes on the slide."))

        menuAdditionalTools.Items.Add(CreateNewRibbonButton(ButtonName:="btnUnlinkFromMSP", ButtonLable:="Unlink Selected Shapes from MS Project",
                                                            OfficeImageID:="TableUnlinkExternalData", Size:=RibbonControlSize.RibbonControlSizeRegular,
                                                            ToolTip:="This button will remove the connection between Microsoft Project and the task shapes selected."))

        Dim menuConvertToMilestone As RibbonMenu = CreateNewRibbonMenu(
            MenuName:="btnConvertToMilestone",
            OfficeImageID:="ShapeChangeShapeGallery", Size:=RibbonControlSize.RibbonControlSizeRegular,
            MenuLable:="Convert Selected Shapes To Milestones")

        menuConvertToMilestone.Items.Add(CreateNewRibbonButton(ButtonName:="btnConvertToStartMilestone", ButtonLable:="Convert to Start Milestone",
                                                              OfficeImageID:="JotShapeDiamond", Size:=RibbonControlSize.RibbonControlSizeRegular,
                                                              ToolTip:="this button will convert the selected shape to a milestone based on it's start date."))

        menuConvertToMilestone.Items.Add(CreateNewRibbonButton(ButtonName:="btnConvertToFinishMilestone", ButtonLable:="Convert to Finish Milestone",
                                                              OfficeImageID:="JotShapeDiamond", Size:=RibbonControlSize.RibbonControlSizeRegular,
                                                              ToolTip:="this button will convert the selected shape to a milestone based on it's finish date."))

        menuAdditionalTools.Items.Add(menuConvertToMilestone)
        Dim menuConvertToTaskOrSummary As RibbonMenu = CreateNewRibbonMenu(
            MenuName:="btnConvertToTaskOrSummary",
            OfficeImageID:="ShapeChangeShapeGallery", Size:=RibbonControlSize.RibbonControlSizeRegular,
            MenuLable:="Convert Selected Shapes To Tasks or Summaries")

        menuConvertToTaskOrSummary.Items.Add(CreateNewRibbonButton(ButtonName:="btnConvertToTask", ButtonLable:="Convert to Task",
                                                              OfficeImageID:="ControlRectangle", Size:=RibbonControlSize.RibbonControlSizeRegular,
                                                              ToolTip:="this button will convert the selected shape to a task."))

        menuConvertToTaskOrSummary.Items.Add(CreateNewRibbonButton(ButtonName:="btnConvertToSummary", ButtonLable:="Convert to Summary",
                                                              OfficeImageID:="ControlRectangle", Size:=RibbonControlSize.RibbonControlSizeRegular,
                                                              ToolTip:="this button will convert the selected shape to a summary."))

        menuAdditionalTools.Items.Add(menuConvertToTaskOrSummary)

        menuAdditionalTools.Items.Add(CreateNewRibbonButton(ButtonName:="btnOverrideTaskTypes", ButtonLable:="Override Selected Shapes Task Type",
                                                              OfficeImageID:="MailMergeUpdateLabels", Size:=RibbonControlSize.RibbonControlSizeRegular,
                                                              ToolTip:="This button open the Task Type Override form, which will allow you to override the task types of the shapes selected."))


        ' Buttons are read back from the menus rather than kept from creation, so each index must
        ' match the Add order above.
        _addStatusDate = CType(menuStatusTool.Items(0), RibbonButton)
        _markAllProgressOnTrack = CType(menuStatusTool.Items(1), RibbonButton)
        _markSelectedProgressOnTrack = CType(menuStatusTool.Items(2), RibbonButton)

        ' Index 0 of menuAdditionalTools is the status submenu and indexes 4 and 5 are submenus,
        ' which is why these lookups skip them.
        _addDates = CType(menuAdditionalTools.Items(1), RibbonButton)
        _addDependencyLinks = CType(menuAdditionalTools.Items(2), RibbonButton)
        _unLinkFromMSProject = CType(menuAdditionalTools.Items(3), RibbonButton)
        _convertToStartMilestone = CType(menuConvertToMilestone.Items(0), RibbonButton)
        _convertToFinishMilestone = CType(menuConvertToMilestone.Items(1), RibbonButton)
        _convertToTask = CType(menuConvertToTaskOrSummary.Items(0), RibbonButton)
        _convertToSummary = CType(menuConvertToTaskOrSummary.Items(1), RibbonButton)
        _overrideTaskTypes = CType(menuAdditionalTools.Items(6), RibbonButton)

    End Sub

    ''' <summary>
    ''' Uses the same build-then-bind approach: positions 0 to 4 are spacing, align, unalign, freeze
    ''' and unfreeze, in Add order.
    ''' </summary>
    Private Sub LoadAlignmentToolsButtons()
        menuAlignmentTools.Items.Add(CreateNewRibbonButton(ButtonName:="btnEvenVerticalSpacing", ButtonLable:="Distribute vertical spacing",
           OfficeImageID:="VerticalSpacingMakeEqual", Size:=RibbonControlSize.RibbonControlSizeRegular,
           ToolTip:="This button will even the spacing of all task shapes created by Presentation Pro from the top of your timescale to the bottom of your timescale grid."))

        menuAlignmentTools.Items.Add(CreateNewRibbonButton(ButtonName:="btnAlignShapesHorizontally", ButtonLable:="Align Selected Shapes",
           OfficeImageID:="AlignDistributeHorizontallyClassic", Size:=RibbonControlSize.RibbonControlSizeRegular,
           ToolTip:="This button will vertically align all of the selected Task Shapes created by Presentation Pro "))

        menuAlignmentTools.Items.Add(CreateNewRibbonButton(ButtonName:="btnUnalignShapes", ButtonLable:="Unalign Selected Shapes",
           OfficeImageID:="TableRowsOrColumnsOrCellsDelete", Size:=RibbonControlSize.RibbonControlSizeRegular,
           ToolTip:="This button remove the vertically grouping all of the selected Task Shapes created by Presentation Pro "))

        menuAlignmentTools.Items.Add(CreateNewRibbonButton(ButtonName:="btnFreezeVerticalPositions", ButtonLable:="Freeze Selected Shapes",
           OfficeImageID:="LockCell", Size:=RibbonControlSize.RibbonControlSizeRegular,
           ToolTip:="This button will prevent selected shapes from being repositioned automatically by Presentation Pro."))

        menuAlignmentTools.Items.Add(CreateNewRibbonButton(ButtonName:="btnUnfreezeVerticalPositions", ButtonLable:="Unfreeze Selected Shapes",
           OfficeImageID:="FreezePanes", Size:=RibbonControlSize.RibbonControlSizeRegular,
           ToolTip:="This button will allow selected shapes to be repositioned automatically by Presentation Pro."))

        _evenVerticalSpacing = CType(menuAlignmentTools.Items(0), RibbonButton)
        _alignSelectedShapes = CType(menuAlignmentTools.Items(1), RibbonButton)
        _unalignSelectedShapes = CType(menuAlignmentTools.Items(2), RibbonButton)
        _freezeSelectedShapes = CType(menuAlignmentTools.Items(3), RibbonButton)
        _unfreezeSelectedShapes = CType(menuAlignmentTools.Items(4), RibbonButton)
    End Sub

    ''' <summary>
    ''' Both buttons are large; index 0 sorts by start date and index 1 by finish date.
    ''' </summary>
    Private Sub LoadSortingToolsButtons()
        menuSortingTools.Items.Add(CreateNewRibbonButton(ButtonName:="btnSortShapesByStartDate", ButtonLable:="Sort shapes by start date",
           OfficeImageID:="StartOfLine", Size:=RibbonControlSize.RibbonControlSizeLarge,
           ToolTip:="This button will sort the shapes on your slide by their start date. " & vbCrLf &
                    "                                                            Aligned shapes will stay aligned."))
        menuSortingTools.Items.Add(CreateNewRibbonButton(ButtonName:="btnSortShapesByFinishDate", ButtonLable:="Sort shapes by finish date",
           OfficeImageID:="EndOfLine", Size:=RibbonControlSize.RibbonControlSizeLarge,
           ToolTip:="This button will sort the shapes on your slide by their finish date. " & vbCrLf &
                    "                                                            Aligned shapes will stay aligned."))
        _sortShapesByStartDate = CType(menuSortingTools.Items(0), RibbonButton)
        _sortShapesByFinishDate = CType(menuSortingTools.Items(1), RibbonButton)
    End Sub

    ''' <summary>
    ''' Factory is the ribbon's control factory, so buttons made here can be added to ribbon menus
    ''' at run time. An empty image id hides the image instead of leaving a blank slot. ScreenTip
    ''' defaults to empty.
    ''' </summary>
    Private Function CreateNewRibbonButton(ButtonName As String, ButtonLable As String,
            OfficeImageID As String, Size As RibbonControlSize, Optional ToolTip As String = "") As RibbonButton

        Dim btn As RibbonButton = Factory.CreateRibbonButton
        btn.Name = ButtonName
        btn.Label = ButtonLable
        If OfficeImageID <> String.Empty Then
            btn.OfficeImageId = OfficeImageID
        Else
            btn.OfficeImageId = String.Empty
            btn.ShowImage = False
        End If
        btn.ControlSize = Size
        btn.ScreenTip = ToolTip
        Return btn
    End Function

    ''' <summary>
    ''' Menus take OfficeImageId as given, with no separate branch for an empty id.
    ''' </summary>
    Private Function CreateNewRibbonMenu(MenuName As String, MenuLable As String,
           OfficeImageID As String, Size As RibbonControlSize, Optional ToolTip As String = "") As RibbonMenu

        Dim btn As RibbonMenu = Factory.CreateRibbonMenu
        btn.Name = MenuName
        btn.Label = MenuLable
        btn.OfficeImageId = OfficeImageID
        btn.ControlSize = Size
        btn.ScreenTip = ToolTip
        Return btn
    End Function
#End Region


#Region "Legend Tools"
    ''' <summary>
    ''' Fills cboLegendType with the built-in types in array order and appends the custom-entry item
    ''' last. The TextChanged handler keeps that item last when new types are added.
    ''' </summary>
    Public Sub PopulateLegendTypes()
        cboLegendType.Items.Clear()
        Dim newItem As RibbonDropDownItem
        For i As Integer = 0 To UBound(LegendDefaultSettings.LegendTypesArray)
            newItem = Factory.CreateRibbonDropDownItem
            newItem.Label = LegendDefaultSettings.LegendTypesArray(i)
            cboLegendType.Items.Add(newItem)
        Next
        newItem = Factory.CreateRibbonDropDownItem
        newItem.Label = "Add custom legend type..."
        cboLegendType.Items.Add(newItem)
    End Sub


    ''' <summary>
    ''' Refills cboLegendShape for the chosen type. Task and summary types get bar shapes, milestone
    ''' types get single shapes, and Timeline gets only Rectangle. Any other text, custom types
    ''' included, gets both lists. The final step selects the stored default shape for the current
    ''' type text, so every type that reaches it needs a LegendDefaults entry.
    ''' </summary>
    Private Sub cboLegendType_TextChanged(sender As Object, e As RibbonControlEventArgs) Handles cboLegendType.TextChanged
        Dim newLegendType As String
        Dim ItemAdded As Boolean = False

        ' Cleared first so shape lists never pile up across type changes.
        cboLegendShape.Items.Clear()
        Select Case cboLegendType.Text
            Case "Task", "Summary", "Task Complete", "Summary Complete"
                CreateRibbonDropDownItems("Rectangle")
                CreateRibbonDropDownItems("Rounded Rectangle")
                CreateRibbonDropDownItems("Circles W/Bar")
                CreateRibbonDropDownItems("Diamonds W/Bar")
                CreateRibbonDropDownItems("Up Triangles W/Bar")
                CreateRibbonDropDownItems("Down Triangles W/Bar")
                CreateRibbonDropDownItems("Up Arrows W/Bar")
                CreateRibbonDropDownItems("Down Arrows W/Bar")
                CreateRibbonDropDownItems("Stars W/Bar")
            Case "Milestone", "Milestone Complete"
                CreateRibbonDropDownItems("Diamond")
                CreateRibbonDropDownItems("Star")
                CreateRibbonDropDownItems("Up Triangle")
                CreateRibbonDropDownItems("Down Triangle")
                CreateRibbonDropDownItems("Circle/Oval")
                CreateRibbonDropDownItems("Up Arrow")
                CreateRibbonDropDownItems("Down Arrow")
            Case "Timeline"
                CreateRibbonDropDownItems("Rectangle")

            Case Else
                ' The comparison is lowercase, so any casing of the custom-entry label starts the
                ' prompt.
                If cboLegendType.Text.ToLower = "add custom legend type..." Then
                    ' Repeats until a new name is accepted or the prompt comes back empty; a
                    ' duplicate shows a message and asks again.
                    Do
                        newLegendType = Interaction.InputBox("Please enter the name of your custom legend", "Add custom legend", "")
                        If newLegendType <> "" Then
                            ' Duplicates are checked against LegendTypesArray ignoring case, so
                            ' entering task matches Task and is refused.
                            If LegendDefaultSettings.LegendTypesArray.Contains(newLegendType, StringComparer.CurrentCultureIgnoreCase) = False Then
                                Dim newItem As RibbonDropDownItem = Factory.CreateRibbonDropDownItem
                                newItem.Label = newLegendType
                                cboLegendType.Items.Add(newItem)
                                ' Selecting the new label makes the shape lookup at the end of the
                                ' handler use the new type.
                                cboLegendType.Text = newItem.Label

                                newItem = Nothing
                                ' After appending, the new item is last and the custom-entry item
                                ' sits at Count - 2. Removing and re-adding it moves it back to
                                ' the end: [Task, …, Add custom, Foo] becomes [Task, …, Foo, Add
                                ' custom].
                                newItem = cboLegendType.Items.Item(cboLegendType.Items.Count - 2)
                                cboLegendType.Items.Remove(newItem)
                                cboLegendType.Items.Add(newItem)
                                ' Registers defaults for the new name before the LegendDefaults
                                ' lookup at the end of this handler reads an entry under it.
                                Globals.PresentationPro.Defaults.AddNewLegendDefaults(newLegendType)
                                ItemAdded = True
                            Else
                                MsgBox("The custom legend you are trying to add already exists. Please enter a different name", MsgBoxStyle.OkOnly + vbExclamation, "Presentation Professional")
                            End If
                        Else
                            ' An empty entry, including a cancelled prompt (InputBox returns an
                            ' empty string), falls back to Task and re-runs this handler to fill
                            ' Task's shapes. Exit Sub then stops this call from adding the full
                            ' shape list or doing the lookup a second time.
                            cboLegendType.Text = "Task"
                            ItemAdded = True
                            cboLegendType_TextChanged(sender, e)
                            Exit Sub
                        End If
                    Loop Until ItemAdded = True
                End If
                ' Reached for custom types, whether just added or added earlier, which may use
                ' every task and milestone shape.
                CreateRibbonDropDownItems("Rectangle")
                CreateRibbonDropDownItems("Rounded Rectangle")
                CreateRibbonDropDownItems("Circles W/Bar")
                CreateRibbonDropDownItems("Diamonds W/Bar")
                CreateRibbonDropDownItems("Up Triangles W/Bar")
                CreateRibbonDropDownItems("Down Triangles W/Bar")
                CreateRibbonDropDownItems("Up Arrows W/Bar")
                CreateRibbonDropDownItems("Down Arrows W/Bar")
                CreateRibbonDropDownItems("Stars W/Bar")
                CreateRibbonDropDownItems("Diamond")
                CreateRibbonDropDownItems("Star")
                CreateRibbonDropDownItems("Up Triangle")
                CreateRibbonDropDownItems("Down Triangle")
                CreateRibbonDropDownItems("Circle/Oval")
                CreateRibbonDropDownItems("Up Arrow")
                CreateRibbonDropDownItems("Down Arrow")
        End Select

        ' Shows the default shape style saved for this legend type.
        cboLegendShape.Text = Globals.PresentationPro.Defaults.LegendDefaults(cboLegendType.Text).LegendShapeStyle
    End Sub

    ''' <summary>
    ''' Adds one label to cboLegendShape, built through Factory like the other dynamic controls.
    ''' </summary>
    Private Sub CreateRibbonDropDownItems(lbl As String)
        Dim newItem As RibbonDropDownItem = Factory.CreateRibbonDropDownItem
        newItem.Label = lbl
        cboLegendShape.Items.Add(newItem)
    End Sub

    ''' <summary>
    ''' Adds a legend of the selected type and shape as one undo step, after both gates pass, with
    ''' Nothing as the third argument.
    ''' </summary>
    Private Sub btnAddLegend_Click(sender As Object, e As RibbonControlEventArgs) Handles btnAddLegend.Click
        If IsCyraVikIsOkayToUse() Then
            If OldVersionConverter.OldVersionConverted() Then
                Globals.PresentationPro.PPTApp.StartNewUndoEntry()
                Legend.AddLegend(cboLegendType.Text, cboLegendShape.Text, Nothing)
            End If
        End If
    End Sub

#End Region

#Region "Text Tools"

    ''' <summary>
    ''' Five alignment buttons share this handler, and each button's Name supplies the direction
    ''' through GetButtonDirection. For example, btnAlignTextCenter matches no keyword and yields
    ''' center.
    ''' </summary>
    Private Sub btnAlignText_Click(sender As Object, e As RibbonControlEventArgs) Handles btnAlignTextBottom.Click, btnAlignTextCenter.Click, btnAlignTextLeft.Click, btnAlignTextRight.Click, btnAlignTextTop.Click
        If IsCyraVikIsOkayToUse() Then
            Globals.PresentationPro.PPTApp.StartNewUndoEntry()
            TextTools.SetTextAlignment(GetButtonDirection(CType(sender, RibbonButton)))
        End If
    End Sub


    ''' <summary>
    ''' Keeps the two mode boxes exclusive and relabels both size buttons for fonts. It acts only
    ''' when the box becomes checked.
    ''' </summary>
    Private Sub chkMoveShapeText_Click(sender As Object, e As RibbonControlEventArgs) Handles chkMoveShapeText.Click
        If IsCyraVikIsOkayToUse() Then
            If chkMoveShapeText.Checked = True Then
                chkMoveShape.Checked = False
                btnIncreaseFontOrShapeSize.Label = "Font Size"
                btnDecreaseFontOrShapeSize.Label = "Font Size"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors chkMoveShapeText_Click, switching to shape mode and relabelling the size buttons for
    ''' shapes.
    ''' </summary>
    Private Sub chkMoveShape_Click(sender As Object, e As RibbonControlEventArgs) Handles chkMoveShape.Click
        If IsCyraVikIsOkayToUse() Then
            If chkMoveShape.Checked = True Then
                chkMoveShapeText.Checked = False
                btnIncreaseFontOrShapeSize.Label = "Shape Size"
                btnDecreaseFontOrShapeSize.Label = "Shape Size"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Four bump buttons share this handler. chkMoveShapeText.Checked tells Bump whether to move
    ''' text, and cboMoveIncrements.Text passes the step as typed text.
    ''' </summary>
    Private Sub btnBump_Click(sender As Object, e As RibbonControlEventArgs) Handles btnBumpDown.Click, _
         btnBumpLeft.Click, _
         btnBumpRight.Click, _
         btnBumpUp.Click
        If IsCyraVikIsOkayToUse() Then
            Globals.PresentationPro.PPTApp.StartNewUndoEntry()
            TextTools.Bump(GetButtonDirection(CType(sender, RibbonButton)), chkMoveShapeText.Checked, cboMoveIncrements.Text)
        End If

    End Sub

    ''' <summary>
    ''' Maps a button Name to a direction keyword by substring, testing in a fixed order where the
    ''' first match wins: left, right, top, up, bottom, down, else center. For example, btnBumpUp
    ''' lowercases to btnbumpup, which fails left, right and top and then matches up. No return type
    ''' is declared, so the String comes back as Object.
    ''' </summary>
    Private Function GetButtonDirection(btn As RibbonButton)
        Select Case True
            Case InStr(btn.Name.ToLower, "left") <> 0
                Return "left"
            Case InStr(btn.Name.ToLower, "right") <> 0
                Return "right"
            Case InStr(btn.Name.ToLower, "top") <> 0
                Return "top"
            Case InStr(btn.Name.ToLower, "up") <> 0
                Return "up"
            Case InStr(btn.Name.ToLower, "bottom") <> 0
                Return "bottom"
            Case InStr(btn.Name.ToLower, "down") <> 0
                Return "down"
            Case Else
                Return "center"
        End Select
    End Function

    ''' <summary>
    ''' Reached through functions_Click, so the gate is checked a second time here. The status-date
    ''' form needs a timeline on the slide and is disposed after ShowCenteredIn returns.
    ''' </summary>
    Private Sub AddStatusDateButtonClick()
        If IsCyraVikIsOkayToUse() Then
            If Timeline.ReturnTimelineObject(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID()) Is Nothing = False Then
                Dim f As New frmAddOrUpdateStatusDate
                f.ShowCenteredIn(PresentationPro.PPTWindow, True)
                f.Dispose()
            Else
                MsgBox("A timeline must exist on the active slide to add a status date.", vbOKOnly + vbExclamation, "Presentation Professional")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Increase and decrease share this handler, told apart by whether the sender's Name contains
    ''' increase. In text mode each selected shape's font size changes; otherwise ChangeShapeHeight
    ''' moves its height by 1 or -1. The whole loop is one undo step, and with no selection nothing
    ''' happens.
    ''' </summary>
    Private Sub btnChangeFontSize_Click(sender As Object, e As RibbonControlEventArgs) Handles btnIncreaseFontOrShapeSize.Click, btnDecreaseFontOrShapeSize.Click
        Dim sRange As Microsoft.Office.Interop.PowerPoint.ShapeRange = ShapeUtilities.GetSelectedShapes()
        If IsCyraVikIsOkayToUse() Then
            If sRange Is Nothing = False Then
                Globals.PresentationPro.PPTApp.StartNewUndoEntry()
                For Each s As Microsoft.Office.Interop.PowerPoint.Shape In sRange
                    If sender.name.ToString.ToLower.Contains("increase") Then
                        If chkMoveShapeText.Checked Then
                            TextTools.IncreaseFontSize(s)
                        Else
                            ShapeUtilities.ChangeShapeHeight(s, 1)
                        End If
                    Else
                        If chkMoveShapeText.Checked Then
                            TextTools.DecreaseFontSize(s)
                        Else
                            ShapeUtilities.ChangeShapeHeight(s, -1)
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Gallery items are told apart by Name. CleanTaskShapes runs before any of them, the
    ''' line-colour item included, so a Name outside the five listed does only that cleaning.
    ''' </summary>
    Private Sub galChangeDisplay_ButtonClick(sender As Object, e As RibbonControlEventArgs) Handles galChangeDisplay.ButtonClick
        Dim btn As RibbonButton = CType(sender, RibbonButton)
        If IsCyraVikIsOkayToUse() Then
            If OldVersionConverter.OldVersionConverted() Then
                Globals.PresentationPro.PPTApp.StartNewUndoEntry()
                Task.CleanTaskShapes(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID())
                Select Case btn.Name
                    Case "btnGantt"
                        GanttFormatter.FormattAllTasksAsGantt(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID())
                    Case "btnWaterfall"
                        GanttFormatter.FormattAllTasksAsWaterfall(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID())
                    Case "btnSelectedGantt"
                        GanttFormatter.FormatSelectedShapesAsGantt()
                    Case "btnSelectedWaterfall"
                        GanttFormatter.FormatSelectedShapesAsWaterfall()
                    Case "btnChangeGanttLineColor"
                        ChangeGanttLineColorClick()
                End Select
            End If
        End If

    End Sub

#End Region

#Region "Help and Support"

    ''' <summary>
    ''' Returns True when no license key is stored, which is exactly when the entry button is shown;
    ''' a key of only whitespace counts as missing.
    ''' </summary>
    Public Function CheckForLicenseKey() As Boolean
        If String.IsNullOrWhiteSpace(Globals.PresentationPro.BRASATECApp.UserInfo.LicenseKey) Then
            btnEnterLicenseKey.Visible = True
        Else
            btnEnterLicenseKey.Visible = False
        End If
        Return btnEnterLicenseKey.Visible
    End Function

    ''' <summary>
    ''' After the entry form returns, visibility is recomputed so the button hides if a key is now
    ''' stored.
    ''' </summary>
    Private Sub btnEnterLicenseKey_Click(sender As Object, e As RibbonControlEventArgs) Handles btnEnterLicenseKey.Click
        Globals.PresentationPro.Boostrapper.ShowEnterLicenseKeyForm(PresentationPro.PPTWindow.Handle, True)
        CheckForLicenseKey()
    End Sub


#End Region

#Region "Timelines and Tasks"

    ''' <summary>
    ''' The legend group's launcher opens the defaults form, which is disposed after ShowCenteredIn
    ''' returns.
    ''' </summary>
    Private Sub grpLegends_DialogLauncherClick(sender As Object, e As RibbonControlEventArgs) Handles grpLegends.DialogLauncherClick
        If IsCyraVikIsOkayToUse() = True Then
            Dim f As New frmLegendDefualtOptions
            f.ShowCenteredIn(PresentationPro.PPTWindow, True)
            f.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Two group launchers share one stored text-tools form, and PPTUtilities.CollectGarbage runs
    ''' before the form is rebuilt or shown.
    ''' </summary>
    Private Sub grpTextTools_DialogLauncherClick(sender As Object, e As RibbonControlEventArgs) Handles grpTextTools.DialogLauncherClick, grpTextAlignment.DialogLauncherClick
        If IsCyraVikIsOkayToUse() Then
            PPTUtilities.CollectGarbage()

            If Globals.PresentationPro.UserForms.ShapeTextToolsForm.IsDisposed Then
                Globals.PresentationPro.UserForms.ShapeTextToolsForm = New frmShapeTextTools
            End If

            Globals.PresentationPro.UserForms.ShapeTextToolsForm.ShowCenteredIn(PresentationPro.PPTWindow, False)
            Globals.PresentationPro.UserForms.ShapeTextToolsForm.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' ShowDialog is modal, so Dispose runs only after the user closes the defaults form.
    ''' </summary>
    Private Sub grpTimelinesAndTasks_DialogLauncherClick(sender As Object, e As RibbonControlEventArgs) Handles grpTimelinesAndTasks.DialogLauncherClick
        If IsCyraVikIsOkayToUse() Then
            Dim f As New frmTimelineAndTaskDefaultOptions
            f.ShowDialog(PresentationPro.PPTWindow)
            f.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same per-presentation toggle as the task pane, but for timeline tools: it opens the
    ''' pane at the scaled width or hides it if open.
    ''' </summary>
    Private Sub btnOpenTimelineTools_Click(sender As Object, e As RibbonControlEventArgs) Handles btnOpenTimelineTools.Click
        If IsCyraVikIsOkayToUse() Then
            If OldVersionConverter.OldVersionConverted() Then
                Dim timelineTools As TimelineToolsTaskPane = (From x As TimelineToolsTaskPane
                    In Globals.PresentationPro.TimelineTools
                 Where x.Presentation Is PPTUtilities.GetActivePpt()).FirstOrDefault

                If (timelineTools IsNot Nothing) Then
                    If (timelineTools.Pane.Visible = False) Then
                        timelineTools.Pane.Width = CInt(320*Globals.PresentationPro.ScalePct)
                        timelineTools.Pane.Visible = True
                    Else
                        timelineTools.Pane.Visible = False
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Swimlane pane toggle, following the timeline tools pattern.
    ''' </summary>
    Private Sub btnAddSwimlane_Click(sender As Object, e As RibbonControlEventArgs) Handles btnAddSwimlane.Click
        If IsCyraVikIsOkayToUse() Then
            If OldVersionConverter.OldVersionConverted() Then
                Dim swimlaneTools As SwimlaneToolsTaskPane = (From x As SwimlaneToolsTaskPane
                    In Globals.PresentationPro.SwimlaneTools
                 Where x.Presentation Is PPTUtilities.GetActivePpt()).FirstOrDefault

                If (swimlaneTools IsNot Nothing) Then
                    If (swimlaneTools.Pane.Visible = False) Then
                        swimlaneTools.Pane.Width = CInt(320*Globals.PresentationPro.ScalePct)
                        swimlaneTools.Pane.Visible = True
                    Else
                        swimlaneTools.Pane.Visible = False
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Main click of the update split button. When OldVersionShapesExistOnSlide reports such
    ''' shapes, it only runs the conversion and stops, so updating needs another click. Otherwise,
    ''' with a timeline present, categorised task shapes open the simple multi-project form and
    ''' uncategorised ones are updated directly.
    ''' </summary>
    Private Sub spltBtnUpdateOptions_Click(sender As Object, e As RibbonControlEventArgs) Handles spltBtnUpdateOptions.Click
        If IsCyraVikIsOkayToUse() Then
            If OldVersionConverter.OldVersionShapesExistOnSlide(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID()) Then
                OldVersionConverter.OldVersionConverted()
                Exit Sub
            End If

            If Timeline.ReturnTimelineObject(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID()) Is Nothing = False Then
                If Task.TaskShapesHaveCategories(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID) Then
                    OpenMultiProjectUpdaterForm()
                Else
                    CreateUpdaterAndUpdate()
                End If
            Else
                MsgBox("You can not update task dates if a timeline does not exist on the page.", vbOKOnly + vbExclamation, "Presentation Professional")
            End If
        End If
    End Sub

    ''' <summary>
    ''' The form is disposed right after ShowCenteredIn returns.
    ''' </summary>
    Private Sub OpenMultiProjectUpdaterForm()
        Dim f As New frmSimpleMultiProjectUpdater
        f.ShowCenteredIn(PresentationPro.PPTWindow, True)
        f.Dispose()
    End Sub

    ''' <summary>
    ''' Order matters: shapes are cleaned, then dates refreshed, then the timeline checked. The
    ''' check reads Pres, SlideID, MinStart and MaxFinish from the updater after
    ''' UpdateAllShapesDatesToMSP has run. All of it falls into one undo step under a wait cursor.
    ''' </summary>
    Private Sub CreateUpdaterAndUpdate()
        Dim Updater As New MSPUpdater
        Globals.PresentationPro.PPTApp.StartNewUndoEntry()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Task.CleanTaskShapes(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID())
        Updater.UpdateAllShapesDatesToMSP(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID())
        Task.CheckTimelineAndAdjustShapes(Updater.Pres, Updater.SlideID, Updater.MinStart, Updater.MaxFinish)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Main click of the import split button: it calls ImportSelectedMSPTasks for the active slide
    ''' as one undo step, under a wait cursor.
    ''' </summary>
    Private Sub spltImportOrAddTasks_Click(sender As Object, e As RibbonControlEventArgs) Handles spltImportOrAddTasks.Click
        Dim importer As New MSPImporter
        If IsCyraVikIsOkayToUse Then
            If OldVersionConverter.OldVersionConverted() Then
                Globals.PresentationPro.PPTApp.StartNewUndoEntry()
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                importer.ImportSelectedMSPTasks(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID())
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            End If
        End If
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Opens the help page with Process.Start, which hands the address to the system's default
    ''' handler.
    ''' </summary>
    Private Sub btnHelp_Click(sender As Object, e As RibbonControlEventArgs) Handles btnHelp.Click
        Process.Start("https://vendor.example/helpandsuport/pptpro/")
    End Sub

    ''' <summary>
    ''' CanUserCheckForUpdates reports in Item1 whether checking is allowed; when it is not, Item2
    ''' holds the message shown as a warning. The update window is opened by its registered Prism
    ''' dialog name, with the PowerPoint window handle passed as OwnerHandle.
    ''' </summary>
    Private Sub btnCheckForUpdates_Click(sender As Object, e As RibbonControlEventArgs) Handles btnCheckForUpdates.Click
        Dim canCheck As Tuple(Of Boolean, String) = Globals.PresentationPro.BRASATECApp.CanUserCheckForUpdates()
        If canCheck.Item1 = True Then
            Dim dlgParameters As IDialogParameters = New DialogParameters
            dlgParameters.Add("OwnerHandle", PresentationPro.PPTWindow.Handle)
            ViewHelper.ShowDialogWindowCenter(PresentationPro.PPTWindow.Handle, "AldeTixUpdaterForm", dlgParameters, Nothing, True)
        Else
            System.Windows.Forms.MessageBox.Show(canCheck.Item2, Globals.PresentationPro.BRASATECApp.Name.DescriptionAttr(), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
        End If
    End Sub

#Region "Legacy Tools"


    ''' <summary>
    ''' Runs only once OldVersionConverted succeeds, filtering by the items on the active slide.
    ''' </summary>
    Private Sub btnFilterProject_Click(sender As Object, e As RibbonControlEventArgs) Handles btnFilterProject.Click
        If OldVersionConverter.OldVersionConverted() Then
            MSPUtilities.FilterProjectForItemsOnSlide(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID())
        End If
    End Sub

    ''' <summary>
    ''' Returns the active project file name, or asks the user to browse for one. An empty string
    ''' comes back if the user cancels the prompt.
    ''' </summary>
    Private Function GetConverterPrjFilePath() As String
        Dim mspConvPath As String = MSPUtilities.GetActiveProjectFileName()
        If mspConvPath = "" Then
            If MsgBox("Please browse for the Microsoft Project files these shapes belong to", MsgBoxStyle.OkCancel, "Presentation Professional") = MsgBoxResult.Ok Then
                mspConvPath = MSPUtilities.BrowseForProjectFile
            End If
        End If
        Return mspConvPath
    End Function

    ''' <summary>
    ''' Exports the task shapes of the active slide to Excel once the gate passes.
    ''' </summary>
    Private Sub btnExportToExcel_Click(sender As Object, e As RibbonControlEventArgs) Handles btnExportToExcel.Click
        If IsCyraVikIsOkayToUse() Then
            ExcelExporter.ExportTaskShapesToExcel(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID())
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Shared gate for ribbon actions; the answer comes from the bootstrapper, which is given the
    ''' PowerPoint window handle.
    ''' </summary>
    Private Function IsCyraVikIsOkayToUse() As Boolean
        Return Globals.PresentationPro.Boostrapper.IsAldeTixOkayToUse(PresentationPro.PPTWindow.Handle)
    End Function

    ''' <summary>
    ''' Creates the rocket milestone shape on the active slide.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As RibbonControlEventArgs) Handles Button1.Click
        RocketMilestone.CreateRocketShape(PPTUtilities.GetActivePpt(), PPTUtilities.GetActiveSlideID())
    End Sub

    ''' <summary>
    ''' Loads settings from InstallDirectory\Settings Templates\&lt;text&gt;.json, so choosing Blue
    ''' loads Settings Templates\Blue.json.
    ''' </summary>
    Private Sub cboSettingsTemplate_TextChanged(sender As Object, e As RibbonControlEventArgs) Handles cboSettingsTemplate.TextChanged
        SettingsTemplate.DeSerializeSettingsTemplate(Path.Combine(Globals.PresentationPro.BRASATECApp.InstallDirectory, "Settings Templates", cboSettingsTemplate.Text & ".json"))
    End Sub

    ''' <summary>
    ''' Saves the current settings under a validated name, reloads the list so the new template
    ''' appears, then selects it.
    ''' </summary>
    Private Sub btnSaveSettingsTemplate_Click(sender As Object, e As RibbonControlEventArgs) Handles btnSaveSettingsTemplate.Click
        Dim newFileName As String = SettingsTemplate.GetValidSettingsTemplateName()
        SettingsTemplate.SerializeSettings(newFileName)
        Me.LoadSettingsTemplates()
        cboSettingsTemplate.Text = newFileName
    End Sub

    ''' <summary>
    ''' Item1 reports success and Item2 holds the imported path. Only on success is the list
    ''' reloaded and the file's name selected.
    ''' </summary>
    Private Sub btnImportSettingsTemplate_Click(sender As Object, e As RibbonControlEventArgs) Handles btnImportSettingsTemplate.Click
        Dim result As Tuple(Of Boolean, String) = SettingsTemplate.ImportSettingsTemplate()
        If result.Item1 = True Then
            Me.LoadSettingsTemplates()
            cboSettingsTemplate.Text = Path.GetFileNameWithoutExtension(result.Item2)
        End If
    End Sub

    ''' <summary>
    ''' Disables the import and update split buttons while IsBusy is True and re-enables both when
    ''' it is False.
    ''' </summary>
    Public Sub SetControlsBusyStatus(IsBusy As Boolean)
        If IsBusy Then
            Me.spltImportOrAddTasks.Enabled = False
            Me.spltBtnUpdateOptions.Enabled = False
            Exit Sub
        End If

        Me.spltImportOrAddTasks.Enabled = True
        Me.spltBtnUpdateOptions.Enabled = True
    End Sub

End Class
