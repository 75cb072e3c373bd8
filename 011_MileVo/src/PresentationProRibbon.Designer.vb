Partial Class PresentationProRibbon
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        If (container IsNot Nothing) Then
            container.Add(Me)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New(Globals.Factory.GetRibbonFactory())

        InitializeComponent()

        Dim btn As Microsoft.Office.Tools.Ribbon.RibbonButton = Me.Factory.CreateRibbonButton
        btn.Label = "Match Legend Styles"
        btn.Name = "btnMatchLegends"
        btn.OfficeImageId = "MailMergeMatchFields"
        btn.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        spltBtnUpdateOptions.Items.Add(btn)
        btn = Nothing
        btn = Me.Factory.CreateRibbonButton
        btn.Label = "Open Updater Form"
        btn.Name = "btnShowUpdateOptions"
        btn.OfficeImageId = "TableSharePointListsRefreshList"
        btn.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        spltBtnUpdateOptions.Items.Add(btn)
        btn = Nothing
        btn = Me.Factory.CreateRibbonButton
        btn.Name = "btnEditExistingTask"
        btn.Label = "Manually Edit Selected Task"
        btn.OfficeImageId = "ShowTaskDetailsPage"
        spltBtnUpdateOptions.Items.Add(btn)
        btn = Nothing
        btn = Me.Factory.CreateRibbonButton
        btn.Label = "Advanced MS Project Import"
        btn.Name = "btnAdvancedImport"
        btn.OfficeImageId = "AddInsMenu"
        spltImportOrAddTasks.Items.Add(btn)
        btn = Nothing
        btn = Me.Factory.CreateRibbonButton
        btn.Label = "Manually Add New Task"
        btn.Name = "btnAddNewTask"
        btn.OfficeImageId = "NewTask"
        spltImportOrAddTasks.Items.Add(btn)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim RibbonDialogLauncherImpl1 As Microsoft.Office.Tools.Ribbon.RibbonDialogLauncher = Me.Factory.CreateRibbonDialogLauncher
        Dim RibbonDropDownItemImpl1 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl2 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl3 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl4 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl5 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDialogLauncherImpl2 As Microsoft.Office.Tools.Ribbon.RibbonDialogLauncher = Me.Factory.CreateRibbonDialogLauncher
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PresentationProRibbon))
        Dim RibbonDialogLauncherImpl3 As Microsoft.Office.Tools.Ribbon.RibbonDialogLauncher = Me.Factory.CreateRibbonDialogLauncher
        Dim RibbonDialogLauncherImpl4 As Microsoft.Office.Tools.Ribbon.RibbonDialogLauncher = Me.Factory.CreateRibbonDialogLauncher
        Dim RibbonDropDownItemImpl6 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl7 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl8 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl9 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Me.PresenationProTab = Me.Factory.CreateRibbonTab
        Me.Group2 = Me.Factory.CreateRibbonGroup
        Me.cboSettingsTemplate = Me.Factory.CreateRibbonComboBox
        Me.btnSaveSettingsTemplate = Me.Factory.CreateRibbonButton
        Me.btnImportSettingsTemplate = Me.Factory.CreateRibbonButton
        Me.grpLegends = Me.Factory.CreateRibbonGroup
        Me.cboLegendType = Me.Factory.CreateRibbonComboBox
        Me.cboLegendShape = Me.Factory.CreateRibbonComboBox
        Me.btnAddLegend = Me.Factory.CreateRibbonButton
        Me.grpTimelinesAndTasks = Me.Factory.CreateRibbonGroup
        Me.btnOpenTimelineTools = Me.Factory.CreateRibbonButton
        Me.spltImportOrAddTasks = Me.Factory.CreateRibbonSplitButton
        Me.spltBtnUpdateOptions = Me.Factory.CreateRibbonSplitButton
        Me.galChangeDisplay = Me.Factory.CreateRibbonGallery
        Me.btnWaterfall = Me.Factory.CreateRibbonButton
        Me.btnGantt = Me.Factory.CreateRibbonButton
        Me.btnSelectedWaterfall = Me.Factory.CreateRibbonButton
        Me.btnSelectedGantt = Me.Factory.CreateRibbonButton
        Me.btnChangeGanttLineColor = Me.Factory.CreateRibbonButton
        Me.btnAddSwimlane = Me.Factory.CreateRibbonButton
        Me.menuAdditionalTools = Me.Factory.CreateRibbonMenu
        Me.grpTextAlignment = Me.Factory.CreateRibbonGroup
        Me.Box6 = Me.Factory.CreateRibbonBox
        Me.Label5 = Me.Factory.CreateRibbonLabel
        Me.btnAlignTextLeft = Me.Factory.CreateRibbonButton
        Me.Label6 = Me.Factory.CreateRibbonLabel
        Me.Box7 = Me.Factory.CreateRibbonBox
        Me.btnAlignTextTop = Me.Factory.CreateRibbonButton
        Me.btnAlignTextCenter = Me.Factory.CreateRibbonButton
        Me.btnAlignTextBottom = Me.Factory.CreateRibbonButton
        Me.Box8 = Me.Factory.CreateRibbonBox
        Me.Label7 = Me.Factory.CreateRibbonLabel
        Me.btnAlignTextRight = Me.Factory.CreateRibbonButton
        Me.Label8 = Me.Factory.CreateRibbonLabel
        Me.grpTextTools = Me.Factory.CreateRibbonGroup
        Me.chkMoveShapeText = Me.Factory.CreateRibbonCheckBox
        Me.chkMoveShape = Me.Factory.CreateRibbonCheckBox
        Me.cboMoveIncrements = Me.Factory.CreateRibbonComboBox
        Me.btnBumpUp = Me.Factory.CreateRibbonButton
        Me.btnBumpDown = Me.Factory.CreateRibbonButton
        Me.btnIncreaseFontOrShapeSize = Me.Factory.CreateRibbonButton
        Me.btnBumpLeft = Me.Factory.CreateRibbonButton
        Me.btnBumpRight = Me.Factory.CreateRibbonButton
        Me.btnDecreaseFontOrShapeSize = Me.Factory.CreateRibbonButton
        Me.menuAlignmentTools = Me.Factory.CreateRibbonMenu
        Me.menuSortingTools = Me.Factory.CreateRibbonMenu
        Me.Button1 = Me.Factory.CreateRibbonButton
        Me.Group1 = Me.Factory.CreateRibbonGroup
        Me.btnFilterProject = Me.Factory.CreateRibbonButton
        Me.btnExportToExcel = Me.Factory.CreateRibbonButton
        Me.grpHelpAndSupport = Me.Factory.CreateRibbonGroup
        Me.btnHelp = Me.Factory.CreateRibbonButton
        Me.btnCheckForUpdates = Me.Factory.CreateRibbonButton
        Me.btnEnterLicenseKey = Me.Factory.CreateRibbonButton
        Me.PresenationProTab.SuspendLayout()
        Me.Group2.SuspendLayout()
        Me.grpLegends.SuspendLayout()
        Me.grpTimelinesAndTasks.SuspendLayout()
        Me.grpTextAlignment.SuspendLayout()
        Me.Box6.SuspendLayout()
        Me.Box7.SuspendLayout()
        Me.Box8.SuspendLayout()
        Me.grpTextTools.SuspendLayout()
        Me.Group1.SuspendLayout()
        Me.grpHelpAndSupport.SuspendLayout()
        Me.SuspendLayout()
        Me.PresenationProTab.Groups.Add(Me.Group2)
        Me.PresenationProTab.Groups.Add(Me.grpLegends)
        Me.PresenationProTab.Groups.Add(Me.grpTimelinesAndTasks)
        Me.PresenationProTab.Groups.Add(Me.grpTextAlignment)
        Me.PresenationProTab.Groups.Add(Me.grpTextTools)
        Me.PresenationProTab.Groups.Add(Me.Group1)
        Me.PresenationProTab.Groups.Add(Me.grpHelpAndSupport)
        Me.PresenationProTab.Label = "BRASATEC Presentation Pro"
        Me.PresenationProTab.Name = "PresenationProTab"
        Me.Group2.Items.Add(Me.cboSettingsTemplate)
        Me.Group2.Items.Add(Me.btnSaveSettingsTemplate)
        Me.Group2.Items.Add(Me.btnImportSettingsTemplate)
        Me.Group2.Label = "Settings Template"
        Me.Group2.Name = "Group2"
        Me.Group2.Visible = False
        Me.cboSettingsTemplate.Label = "Template:"
        Me.cboSettingsTemplate.Name = "cboSettingsTemplate"
        Me.cboSettingsTemplate.Text = Nothing
        Me.btnSaveSettingsTemplate.Label = "Save New Template"
        Me.btnSaveSettingsTemplate.Name = "btnSaveSettingsTemplate"
        Me.btnSaveSettingsTemplate.OfficeImageId = "FileSave"
        Me.btnSaveSettingsTemplate.ShowImage = True
        Me.btnImportSettingsTemplate.Label = "Import Template"
        Me.btnImportSettingsTemplate.Name = "btnImportSettingsTemplate"
        Me.btnImportSettingsTemplate.OfficeImageId = "ImportSavedImports"
        Me.btnImportSettingsTemplate.ShowImage = True
        RibbonDialogLauncherImpl1.ScreenTip = "Open Legend Default Options"
        RibbonDialogLauncherImpl1.SuperTip = "Click here to open the Legend Defaul Options Form. Use it to adjust how legend shapes will appear by default when they are added to the page."
        Me.grpLegends.DialogLauncher = RibbonDialogLauncherImpl1
        Me.grpLegends.Items.Add(Me.cboLegendType)
        Me.grpLegends.Items.Add(Me.cboLegendShape)
        Me.grpLegends.Items.Add(Me.btnAddLegend)
        Me.grpLegends.Label = "Legends"
        Me.grpLegends.Name = "grpLegends"
        RibbonDropDownItemImpl1.Label = "Task"
        RibbonDropDownItemImpl2.Label = "Summary"
        RibbonDropDownItemImpl3.Label = "Milestone"
        RibbonDropDownItemImpl4.Label = "Timeline"
        RibbonDropDownItemImpl5.Label = "Add custom legend type..."
        Me.cboLegendType.Items.Add(RibbonDropDownItemImpl1)
        Me.cboLegendType.Items.Add(RibbonDropDownItemImpl2)
        Me.cboLegendType.Items.Add(RibbonDropDownItemImpl3)
        Me.cboLegendType.Items.Add(RibbonDropDownItemImpl4)
        Me.cboLegendType.Items.Add(RibbonDropDownItemImpl5)
        Me.cboLegendType.Label = "Type:  "
        Me.cboLegendType.Name = "cboLegendType"
        Me.cboLegendType.Text = Nothing
        Me.cboLegendShape.Label = "Shape:"
        Me.cboLegendShape.Name = "cboLegendShape"
        Me.cboLegendShape.Text = "Rectangle"
        Me.btnAddLegend.Label = "Add New Legend"
        Me.btnAddLegend.Name = "btnAddLegend"
        Me.btnAddLegend.OfficeImageId = "ShapesMoreShapes"
        Me.btnAddLegend.ScreenTip = "Add a new legend to the current slide"
        Me.btnAddLegend.ShowImage = True
        Me.btnAddLegend.SuperTip = "Click this button to add a new legend to the current slide. The legend type and style will follow the above selections."
        RibbonDialogLauncherImpl2.ScreenTip = "Open Default Options"
        RibbonDialogLauncherImpl2.SuperTip = "Click here to open The Default Options Form. It will allow you to setup all default preferences for making timelines and task shapes."
        Me.grpTimelinesAndTasks.DialogLauncher = RibbonDialogLauncherImpl2
        Me.grpTimelinesAndTasks.Items.Add(Me.btnOpenTimelineTools)
        Me.grpTimelinesAndTasks.Items.Add(Me.spltImportOrAddTasks)
        Me.grpTimelinesAndTasks.Items.Add(Me.spltBtnUpdateOptions)
        Me.grpTimelinesAndTasks.Items.Add(Me.galChangeDisplay)
        Me.grpTimelinesAndTasks.Items.Add(Me.btnAddSwimlane)
        Me.grpTimelinesAndTasks.Items.Add(Me.menuAdditionalTools)
        Me.grpTimelinesAndTasks.Label = "Timelines and Tasks"
        Me.grpTimelinesAndTasks.Name = "grpTimelinesAndTasks"
        Me.btnOpenTimelineTools.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnOpenTimelineTools.Image = CType(resources.GetObject("btnOpenTimelineTools.Image"), System.Drawing.Image)
        Me.btnOpenTimelineTools.Label = "Timeline Tools"
        Me.btnOpenTimelineTools.Name = "btnOpenTimelineTools"
        Me.btnOpenTimelineTools.ScreenTip = "Timeline Tools"
        Me.btnOpenTimelineTools.ShowImage = True
        Me.btnOpenTimelineTools.SuperTip = "Display the timescale tools as a task pane on the right of the page"
        Me.spltImportOrAddTasks.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.spltImportOrAddTasks.Image = CType(resources.GetObject("spltImportOrAddTasks.Image"), System.Drawing.Image)
        Me.spltImportOrAddTasks.ItemSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.spltImportOrAddTasks.Label = "Import Shapes"
        Me.spltImportOrAddTasks.Name = "spltImportOrAddTasks"
        Me.spltImportOrAddTasks.OfficeImageId = "SmartArtAddShapeAbove"
        Me.spltImportOrAddTasks.ScreenTip = "Add task shapes to the current PowerPoint page"
        Me.spltImportOrAddTasks.SuperTip = "Click on the top button to import task shapes based on the current selection in Microsot Project.  Expand the menu to display options for importing and updating tasks on a PowerPoint page"
        Me.spltImportOrAddTasks.Tag = ""
        Me.spltBtnUpdateOptions.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.spltBtnUpdateOptions.ItemSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.spltBtnUpdateOptions.Label = "Update Shapes"
        Me.spltBtnUpdateOptions.Name = "spltBtnUpdateOptions"
        Me.spltBtnUpdateOptions.OfficeImageId = "AccessRefreshAllLists"
        Me.spltBtnUpdateOptions.ScreenTip = "Format, display and synchronize tasks on the PowerPoint"
        Me.spltBtnUpdateOptions.SuperTip = "Click the top button to syncronize task shapes to the active Microsoft Project File. Expand the menu to display options for timeline synchronization, shape styles and shape formats."
        Me.galChangeDisplay.Buttons.Add(Me.btnWaterfall)
        Me.galChangeDisplay.Buttons.Add(Me.btnGantt)
        Me.galChangeDisplay.Buttons.Add(Me.btnSelectedWaterfall)
        Me.galChangeDisplay.Buttons.Add(Me.btnSelectedGantt)
        Me.galChangeDisplay.Buttons.Add(Me.btnChangeGanttLineColor)
        Me.galChangeDisplay.Label = "Display Style Tools"
        Me.galChangeDisplay.Name = "galChangeDisplay"
        Me.galChangeDisplay.OfficeImageId = "PictureChange"
        Me.galChangeDisplay.ScreenTip = "Change Display Style"
        Me.galChangeDisplay.ShowImage = True
        Me.galChangeDisplay.SuperTip = "Set the page layout as Gantt or Waterfall styles"
        Me.btnWaterfall.Label = "Set all shapes in Waterfall Style"
        Me.btnWaterfall.Name = "btnWaterfall"
        Me.btnWaterfall.OfficeImageId = "OutlineShowFirstLineOnly"
        Me.btnWaterfall.ScreenTip = "Click this button to format all tasks shapes on this page into the Waterfall style"
        Me.btnWaterfall.ShowImage = True
        Me.btnGantt.Label = "Set all shapes in Gantt Style"
        Me.btnGantt.Name = "btnGantt"
        Me.btnGantt.OfficeImageId = "ViewGridlinesPowerPoint"
        Me.btnGantt.ScreenTip = "Click this button to format all tasks shapes on this page into the Gantt style"
        Me.btnGantt.ShowImage = True
        Me.btnSelectedWaterfall.Label = "Set selected shapes in Waterfall Style"
        Me.btnSelectedWaterfall.Name = "btnSelectedWaterfall"
        Me.btnSelectedWaterfall.OfficeImageId = "OutlineCollapseMenu"
        Me.btnSelectedWaterfall.ScreenTip = "Click this button to format the task shapes selected into the Waterfall style"
        Me.btnSelectedWaterfall.ShowImage = True
        Me.btnSelectedGantt.Label = "Set selected shapes in Gantt Style"
        Me.btnSelectedGantt.Name = "btnSelectedGantt"
        Me.btnSelectedGantt.OfficeImageId = "TableRowSelect"
        Me.btnSelectedGantt.ScreenTip = "Click this button to format the task shapes selected into the Gantt style"
        Me.btnSelectedGantt.ShowImage = True
        Me.btnChangeGanttLineColor.Label = "Change Gantt Line color"
        Me.btnChangeGanttLineColor.Name = "btnChangeGanttLineColor"
        Me.btnChangeGanttLineColor.OfficeImageId = "ControlLineColorPicker"
        Me.btnChangeGanttLineColor.ScreenTip = "This button will allow you to change the color of gantt line shapes if they exist on the slide."
        Me.btnChangeGanttLineColor.ShowImage = True
        Me.btnAddSwimlane.Label = "Add Swimlane"
        Me.btnAddSwimlane.Name = "btnAddSwimlane"
        Me.btnAddSwimlane.OfficeImageId = "SmartArtAddShapeBefore"
        Me.btnAddSwimlane.ScreenTip = "Show The Swimlane Tools"
        Me.btnAddSwimlane.ShowImage = True
        Me.btnAddSwimlane.SuperTip = "Click this button to show the Swimlane Tools Task Pane. as a task pane to the right of the PowerPoint page.  ""Swimlanes"" are logical sections or groups of items on a page."
        Me.menuAdditionalTools.Dynamic = True
        Me.menuAdditionalTools.Label = "Additional Tools"
        Me.menuAdditionalTools.Name = "menuAdditionalTools"
        Me.menuAdditionalTools.OfficeImageId = "ReadingViewToolsMenu"
        Me.menuAdditionalTools.ScreenTip = "Additional Tools and Utilities"
        Me.menuAdditionalTools.ShowImage = True
        Me.menuAdditionalTools.SuperTip = "Add a status date or dates to task shapes"
        RibbonDialogLauncherImpl3.ScreenTip = "Open Text Tools"
        RibbonDialogLauncherImpl3.SuperTip = resources.GetString("RibbonDialogLauncherImpl3.SuperTip")
        Me.grpTextAlignment.DialogLauncher = RibbonDialogLauncherImpl3
        Me.grpTextAlignment.Items.Add(Me.Box6)
        Me.grpTextAlignment.Items.Add(Me.Box7)
        Me.grpTextAlignment.Items.Add(Me.Box8)
        Me.grpTextAlignment.Label = "Shape Text Alignment"
        Me.grpTextAlignment.Name = "grpTextAlignment"
        Me.Box6.BoxStyle = Microsoft.Office.Tools.Ribbon.RibbonBoxStyle.Vertical
        Me.Box6.Items.Add(Me.Label5)
        Me.Box6.Items.Add(Me.btnAlignTextLeft)
        Me.Box6.Items.Add(Me.Label6)
        Me.Box6.Name = "Box6"
        Me.Label5.Label = "L"
        Me.Label5.Name = "Label5"
        Me.Label5.ShowLabel = False
        Me.btnAlignTextLeft.Label = "Left"
        Me.btnAlignTextLeft.Name = "btnAlignTextLeft"
        Me.btnAlignTextLeft.OfficeImageId = "ShapeLeftArrow"
        Me.btnAlignTextLeft.ScreenTip = "Align shape text to the left of each selected shapes"
        Me.btnAlignTextLeft.ShowImage = True
        Me.Label6.Label = "L"
        Me.Label6.Name = "Label6"
        Me.Label6.ShowLabel = False
        Me.Box7.BoxStyle = Microsoft.Office.Tools.Ribbon.RibbonBoxStyle.Vertical
        Me.Box7.Items.Add(Me.btnAlignTextTop)
        Me.Box7.Items.Add(Me.btnAlignTextCenter)
        Me.Box7.Items.Add(Me.btnAlignTextBottom)
        Me.Box7.Name = "Box7"
        Me.btnAlignTextTop.Label = "Top"
        Me.btnAlignTextTop.Name = "btnAlignTextTop"
        Me.btnAlignTextTop.OfficeImageId = "ShapeUpArrow"
        Me.btnAlignTextTop.ScreenTip = "Align shape text to the top of each selected shapes"
        Me.btnAlignTextTop.ShowImage = True
        Me.btnAlignTextCenter.Label = "Center"
        Me.btnAlignTextCenter.Name = "btnAlignTextCenter"
        Me.btnAlignTextCenter.OfficeImageId = "TextAlignCenter"
        Me.btnAlignTextCenter.ScreenTip = "Align shape text to the center of each selected shapes"
        Me.btnAlignTextCenter.ShowImage = True
        Me.btnAlignTextBottom.Label = "Bottom"
        Me.btnAlignTextBottom.Name = "btnAlignTextBottom"
        Me.btnAlignTextBottom.OfficeImageId = "ShapeDownArrow"
        Me.btnAlignTextBottom.ScreenTip = "Align shape text to the bottom of each selected shapes"
        Me.btnAlignTextBottom.ShowImage = True
        Me.Box8.BoxStyle = Microsoft.Office.Tools.Ribbon.RibbonBoxStyle.Vertical
        Me.Box8.Items.Add(Me.Label7)
        Me.Box8.Items.Add(Me.btnAlignTextRight)
        Me.Box8.Items.Add(Me.Label8)
        Me.Box8.Name = "Box8"
        Me.Label7.Label = "L"
        Me.Label7.Name = "Label7"
        Me.Label7.ShowLabel = False
        Me.btnAlignTextRight.Label = "Right"
        Me.btnAlignTextRight.Name = "btnAlignTextRight"
        Me.btnAlignTextRight.OfficeImageId = "ShapeRightArrow"
        Me.btnAlignTextRight.ScreenTip = "Align shape text to the right of each selected shapes"
        Me.btnAlignTextRight.ShowImage = True
        Me.Label8.Label = "L"
        Me.Label8.Name = "Label8"
        Me.Label8.ShowLabel = False
        RibbonDialogLauncherImpl4.ScreenTip = "Open Text Tools"
        RibbonDialogLauncherImpl4.SuperTip = resources.GetString("RibbonDialogLauncherImpl4.SuperTip")
        Me.grpTextTools.DialogLauncher = RibbonDialogLauncherImpl4
        Me.grpTextTools.Items.Add(Me.chkMoveShapeText)
        Me.grpTextTools.Items.Add(Me.chkMoveShape)
        Me.grpTextTools.Items.Add(Me.cboMoveIncrements)
        Me.grpTextTools.Items.Add(Me.btnBumpUp)
        Me.grpTextTools.Items.Add(Me.btnBumpDown)
        Me.grpTextTools.Items.Add(Me.btnIncreaseFontOrShapeSize)
        Me.grpTextTools.Items.Add(Me.btnBumpLeft)
        Me.grpTextTools.Items.Add(Me.btnBumpRight)
        Me.grpTextTools.Items.Add(Me.btnDecreaseFontOrShapeSize)
        Me.grpTextTools.Items.Add(Me.menuAlignmentTools)
        Me.grpTextTools.Items.Add(Me.menuSortingTools)
        Me.grpTextTools.Items.Add(Me.Button1)
        Me.grpTextTools.Label = "Move/Resize Shape or Shape Text"
        Me.grpTextTools.Name = "grpTextTools"
        Me.chkMoveShapeText.Checked = True
        Me.chkMoveShapeText.Label = "Shape Text"
        Me.chkMoveShapeText.Name = "chkMoveShapeText"
        Me.chkMoveShape.Label = "Shape"
        Me.chkMoveShape.Name = "chkMoveShape"
        RibbonDropDownItemImpl6.Label = "Normal"
        RibbonDropDownItemImpl7.Label = "Coarse"
        RibbonDropDownItemImpl8.Label = "Fine"
        RibbonDropDownItemImpl9.Label = "So Fine"
        Me.cboMoveIncrements.Items.Add(RibbonDropDownItemImpl6)
        Me.cboMoveIncrements.Items.Add(RibbonDropDownItemImpl7)
        Me.cboMoveIncrements.Items.Add(RibbonDropDownItemImpl8)
        Me.cboMoveIncrements.Items.Add(RibbonDropDownItemImpl9)
        Me.cboMoveIncrements.Label = "Move Increments"
        Me.cboMoveIncrements.Name = "cboMoveIncrements"
        Me.cboMoveIncrements.ScreenTip = "Select Bump Increment"
        Me.cboMoveIncrements.ShowLabel = False
        Me.cboMoveIncrements.SuperTip = "The selection in this box will determine how far each text or shape position bump will be"
        Me.cboMoveIncrements.Text = "Normal"
        Me.btnBumpUp.Label = "Up"
        Me.btnBumpUp.Name = "btnBumpUp"
        Me.btnBumpUp.OfficeImageId = "ObjectNudgeUp"
        Me.btnBumpUp.ScreenTip = "Slightly bump up a shape's text or shape's position"
        Me.btnBumpUp.ShowImage = True
        Me.btnBumpDown.Label = "Down"
        Me.btnBumpDown.Name = "btnBumpDown"
        Me.btnBumpDown.OfficeImageId = "ObjectNudgeDown"
        Me.btnBumpDown.ScreenTip = "Slightly bump down a shape's text or shape's position"
        Me.btnBumpDown.ShowImage = True
        Me.btnIncreaseFontOrShapeSize.Label = "Font Size"
        Me.btnIncreaseFontOrShapeSize.Name = "btnIncreaseFontOrShapeSize"
        Me.btnIncreaseFontOrShapeSize.OfficeImageId = "UpArrow2"
        Me.btnIncreaseFontOrShapeSize.ShowImage = True
        Me.btnBumpLeft.Label = "Left"
        Me.btnBumpLeft.Name = "btnBumpLeft"
        Me.btnBumpLeft.OfficeImageId = "ObjectNudgeLeft"
        Me.btnBumpLeft.ScreenTip = "Slightly bump left a shape's text or shape's position"
        Me.btnBumpLeft.ShowImage = True
        Me.btnBumpRight.Label = "Right"
        Me.btnBumpRight.Name = "btnBumpRight"
        Me.btnBumpRight.OfficeImageId = "ObjectNudgeRight"
        Me.btnBumpRight.ScreenTip = "Slightly bump right a shape's text or shape's position"
        Me.btnBumpRight.ShowImage = True
        Me.btnDecreaseFontOrShapeSize.Label = "Font Size"
        Me.btnDecreaseFontOrShapeSize.Name = "btnDecreaseFontOrShapeSize"
        Me.btnDecreaseFontOrShapeSize.OfficeImageId = "DownArrow2"
        Me.btnDecreaseFontOrShapeSize.ShowImage = True
        Me.menuAlignmentTools.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.menuAlignmentTools.Dynamic = True
        Me.menuAlignmentTools.Label = "Alignment Tools"
        Me.menuAlignmentTools.Name = "menuAlignmentTools"
        Me.menuAlignmentTools.OfficeImageId = "AlignDialog"
        Me.menuAlignmentTools.ScreenTip = "Align or unalign a group of selected shapes on a horizontal plane"
        Me.menuAlignmentTools.ShowImage = True
        Me.menuSortingTools.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.menuSortingTools.Dynamic = True
        Me.menuSortingTools.Label = "Sorting Tools"
        Me.menuSortingTools.Name = "menuSortingTools"
        Me.menuSortingTools.OfficeImageId = "SortUp"
        Me.menuSortingTools.ScreenTip = "Sort shapes on your page by their start or finish dates"
        Me.menuSortingTools.ShowImage = True
        Me.Button1.Label = "Rocket"
        Me.Button1.Name = "Button1"
        Me.Button1.Visible = False
        Me.Group1.Items.Add(Me.btnFilterProject)
        Me.Group1.Items.Add(Me.btnExportToExcel)
        Me.Group1.Label = "Misc"
        Me.Group1.Name = "Group1"
        Me.btnFilterProject.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnFilterProject.Label = "Filter Project"
        Me.btnFilterProject.Name = "btnFilterProject"
        Me.btnFilterProject.OfficeImageId = "AutoFilterClassic"
        Me.btnFilterProject.ScreenTip = "Filter Microsoft Project for items on this slide"
        Me.btnFilterProject.ShowImage = True
        Me.btnFilterProject.SuperTip = "Click this button to filter your active Microsoft Project file for items linked to it on this slide."
        Me.btnExportToExcel.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnExportToExcel.Label = "Export Shape Data to Excel"
        Me.btnExportToExcel.Name = "btnExportToExcel"
        Me.btnExportToExcel.OfficeImageId = "PivotExportToExcel"
        Me.btnExportToExcel.ShowImage = True
        Me.grpHelpAndSupport.Items.Add(Me.btnHelp)
        Me.grpHelpAndSupport.Items.Add(Me.btnCheckForUpdates)
        Me.grpHelpAndSupport.Items.Add(Me.btnEnterLicenseKey)
        Me.grpHelpAndSupport.Label = "Help and Support"
        Me.grpHelpAndSupport.Name = "grpHelpAndSupport"
        Me.btnHelp.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnHelp.Label = "Help"
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.OfficeImageId = "FunctionsLogicalInsertGallery"
        Me.btnHelp.ShowImage = True
        Me.btnCheckForUpdates.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnCheckForUpdates.Label = "Check for Updates"
        Me.btnCheckForUpdates.Name = "btnCheckForUpdates"
        Me.btnCheckForUpdates.OfficeImageId = "FunctionsLookupReferenceInsertGallery"
        Me.btnCheckForUpdates.ShowImage = True
        Me.btnEnterLicenseKey.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnEnterLicenseKey.Label = "Enter or Request a License Key"
        Me.btnEnterLicenseKey.Name = "btnEnterLicenseKey"
        Me.btnEnterLicenseKey.OfficeImageId = "AdpPrimaryKey"
        Me.btnEnterLicenseKey.ShowImage = True
        Me.btnEnterLicenseKey.Visible = False
        Me.Name = "PresentationProRibbon"
        Me.RibbonType = "Microsoft.PowerPoint.Presentation"
        Me.Tabs.Add(Me.PresenationProTab)
        Me.PresenationProTab.ResumeLayout(False)
        Me.PresenationProTab.PerformLayout()
        Me.Group2.ResumeLayout(False)
        Me.Group2.PerformLayout()
        Me.grpLegends.ResumeLayout(False)
        Me.grpLegends.PerformLayout()
        Me.grpTimelinesAndTasks.ResumeLayout(False)
        Me.grpTimelinesAndTasks.PerformLayout()
        Me.grpTextAlignment.ResumeLayout(False)
        Me.grpTextAlignment.PerformLayout()
        Me.Box6.ResumeLayout(False)
        Me.Box6.PerformLayout()
        Me.Box7.ResumeLayout(False)
        Me.Box7.PerformLayout()
        Me.Box8.ResumeLayout(False)
        Me.Box8.PerformLayout()
        Me.grpTextTools.ResumeLayout(False)
        Me.grpTextTools.PerformLayout()
        Me.Group1.ResumeLayout(False)
        Me.Group1.PerformLayout()
        Me.grpHelpAndSupport.ResumeLayout(False)
        Me.grpHelpAndSupport.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PresenationProTab As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents btnOpenTimelineTools As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents grpTimelinesAndTasks As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents btnHelp As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents grpTextTools As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents btnAddSwimlane As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents grpHelpAndSupport As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents btnCheckForUpdates As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents chkMoveShapeText As Microsoft.Office.Tools.Ribbon.RibbonCheckBox
    Friend WithEvents chkMoveShape As Microsoft.Office.Tools.Ribbon.RibbonCheckBox
    Friend WithEvents cboMoveIncrements As Microsoft.Office.Tools.Ribbon.RibbonComboBox
    Friend WithEvents btnBumpUp As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnBumpDown As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnBumpLeft As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnBumpRight As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents grpTextAlignment As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents Box6 As Microsoft.Office.Tools.Ribbon.RibbonBox
    Friend WithEvents Label5 As Microsoft.Office.Tools.Ribbon.RibbonLabel
    Friend WithEvents btnAlignTextLeft As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Label6 As Microsoft.Office.Tools.Ribbon.RibbonLabel
    Friend WithEvents Box7 As Microsoft.Office.Tools.Ribbon.RibbonBox
    Friend WithEvents btnAlignTextTop As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnAlignTextCenter As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnAlignTextBottom As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Box8 As Microsoft.Office.Tools.Ribbon.RibbonBox
    Friend WithEvents Label7 As Microsoft.Office.Tools.Ribbon.RibbonLabel
    Friend WithEvents btnAlignTextRight As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Label8 As Microsoft.Office.Tools.Ribbon.RibbonLabel
    Friend WithEvents btnIncreaseFontOrShapeSize As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnDecreaseFontOrShapeSize As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents galChangeDisplay As Microsoft.Office.Tools.Ribbon.RibbonGallery
    Friend WithEvents btnWaterfall As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnGantt As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents grpLegends As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents cboLegendType As Microsoft.Office.Tools.Ribbon.RibbonComboBox
    Friend WithEvents cboLegendShape As Microsoft.Office.Tools.Ribbon.RibbonComboBox
    Friend WithEvents btnAddLegend As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnEnterLicenseKey As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents spltBtnUpdateOptions As Microsoft.Office.Tools.Ribbon.RibbonSplitButton
    Friend WithEvents spltImportOrAddTasks As Microsoft.Office.Tools.Ribbon.RibbonSplitButton
    Friend WithEvents menuAdditionalTools As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents btnFilterProject As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents menuAlignmentTools As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Group1 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents btnExportToExcel As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnSelectedGantt As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnSelectedWaterfall As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnChangeGanttLineColor As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Button1 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents menuSortingTools As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Group2 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents cboSettingsTemplate As Microsoft.Office.Tools.Ribbon.RibbonComboBox
    Friend WithEvents btnSaveSettingsTemplate As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnImportSettingsTemplate As Microsoft.Office.Tools.Ribbon.RibbonButton
End Class
