' Holds the per-task settings for the extra shapes a task can carry: a progress bar, baseline and
' "other" reference tasks, and baseline, deadline and other reference milestones. The constructor
' calls SetAdditionalShapeDefaults, which fills each group from Globals.PresentationPro.Defaults,
' indexed by TaskReferenceType. Each feature flag is switched off, and styles, sizes, colours,
' alignments and import field names are copied in. Calling it again later resets every public
' field. The attached ProgressBar object is kept apart from this reset: it is set through
' AddProgressBar and read through ProgBar.
Option Explicit On
Option Strict On

Public Class AdvancedTaskOptions
    ''' <summary>
    ''' Colour members here and below hold RGB integers converted from the defaults' ARGB fill
    ''' colours, and the string members hold style, position and alignment values copied from the
    ''' defaults.
    ''' </summary>
    Public HasProgressBar As Boolean
    Public ProgressBarRGB As Integer
    Public ProgressBarPosition As String
    Public PctCompleteTextAlignment As String
    Public MSPPctCompleteField As String
    Public AutoCalcPctCpt As Boolean
    Public PctComplete As Integer

    Public HasBaselineRefTask As Boolean
    Public BaselineRefTaskShapeStyle As String
    Public BaselineRefTaskRelativeSizePercentage As Integer
    Public BaselineRefTaskShapeColorRGB As Integer
    Public BaselineRefTaskTextAlignment As String
    Public BaselineRefTaskText As String

    Public HasOtherRefTask As Boolean
    ''' <summary>
    ''' The "other" reference task keeps both explicit dates and the names of the import fields to
    ''' read them from; both dates start at the current time.
    ''' </summary>
    Public OtherRefTaskStart As Date
    Public OtherRefTaskFinish As Date
    Public OtherRefTaskStartField As String
    Public OtherRefTaskFinishField As String
    Public OtherRefTaskShapeStyle As String
    Public OtherRefTaskRelativeSizePercentage As Integer
    Public OtherRefTaskShapeColorRGB As Integer
    Public OtherRefTaskTextAlignment As String
    Public OtherRefTaskText As String

    Public HasBaselineRefMilestone As Boolean
    Public BaselineRefMSShapeStyle As String
    Public BaselineRefMSRelativeSizePercentage As Integer
    Public BaselineRefMSShapeColorRGB As Integer
    Public BaselineRefMSTextAlignment As String
    ''' <summary>
    ''' Milestone groups carry a connector flag that the task groups lack; its starting value comes
    ''' from the defaults' AddConnectingLine rather than being forced off.
    ''' </summary>
    Public HasBaselineRefMSConnector As Boolean
    Public BaselineRefMSText As String

    Public HasDeadlineRefMilestone As Boolean
    Public DeadlineRefMSShapeStyle As String
    Public DeadlineRefMSRelativeSizePercentage As Integer
    Public DeadlineRefMSShapeColorRGB As Integer
    Public DeadlineRefMSTextAlignment As String
    Public HasDeadlineRefMSConnector As Boolean
    Public DeadlineRefMSText As String

    Public HasOtherRefMilestone As Boolean
    Public OtherRefMSDate As Date
    ''' <summary>
    ''' Typed Object, unlike the String field names of the reference task, so it takes whatever
    ''' MSPImportDefaults.OtherRefMSDateField holds without a conversion under Option Strict.
    ''' </summary>
    Public OtherRefMSDateField As Object
    Public OtherRefMSShapeStyle As String
    Public OtherRefMSRelativeSizePercentage As Integer
    Public OtherRefMSShapeColorRGB As Integer
    Public OtherRefMSTextAlignment As String
    Public HasOtherRefMSConnector As Boolean
    Public OtherRefMSText As String


    ''' <summary>
    ''' Calls SetAdditionalShapeDefaults so every public field is populated from the defaults as
    ''' soon as the object exists.
    ''' </summary>
    Public Sub New()
        SetAdditionalShapeDefaults()
    End Sub

    ''' <summary>
    ''' Sets all shape defaults from the Options dialog
    ''' </summary>
    Public Sub SetAdditionalShapeDefaults()
        'This routine gets called in New() to set these values the first time
        'When the pane gets loaded after initialization, these need to be set to the ones
        'from the fileoptions - this gets done in TaskToolsUC.LoadTaskToolsDefaults()

        With Globals.PresentationPro.Defaults.ProgressBarDefaults
            ' Every Has flag is forced to False whatever the defaults say, so a freshly reset
            ' instance adds no extra shapes until a caller enables them.
            HasProgressBar = False
            ProgressBarRGB = ColorUtilities.ARGBToRGB(.ProgressBarFillColorARGB)
            ProgressBarPosition = .Position
            PctCompleteTextAlignment = .TextAlignment
            ' Import-related values (field names and label texts) come from MSPImportDefaults, not
            ' from the shape defaults selected by the With block.
            MSPPctCompleteField = Globals.PresentationPro.Defaults.MSPImportDefaults.ProgressBarPctCompleteField
            AutoCalcPctCpt = False
            ' Starts at 1, not 0.
            PctComplete = 1
        End With

        ' Reference tasks are looked up by TaskReferenceType: Baseline and Other here, while the
        ' milestone groups below use Baseline, Deadline and Other.
        With Globals.PresentationPro.Defaults.ReferenceTaskDefaults(TaskReferenceType.Baseline)
            HasBaselineRefTask = False
            BaselineRefTaskShapeStyle = .ShapeStyle
            BaselineRefTaskRelativeSizePercentage = .RelativeSize
            BaselineRefTaskShapeColorRGB = ColorUtilities.ARGBToRGB(.FillColorARGB)
            BaselineRefTaskTextAlignment = .TextAlignment
            BaselineRefTaskText = Globals.PresentationPro.Defaults.MSPImportDefaults.BaselineRefTaskText
        End With

        With Globals.PresentationPro.Defaults.ReferenceTaskDefaults(TaskReferenceType.Other)
            HasOtherRefTask = False
            ' Now is read at call time, including the time of day, so each call to this method
            ' moves these dates to the current moment.
            OtherRefTaskStart = Now
            OtherRefTaskFinish = Now
            OtherRefTaskStartField = Globals.PresentationPro.Defaults.MSPImportDefaults.OtherRefTaskStartField
            OtherRefTaskFinishField = Globals.PresentationPro.Defaults.MSPImportDefaults.OtherRefTaskFinishField
            OtherRefTaskShapeStyle = .ShapeStyle
            OtherRefTaskRelativeSizePercentage = .RelativeSize
            OtherRefTaskShapeColorRGB = ColorUtilities.ARGBToRGB(.FillColorARGB)
            OtherRefTaskTextAlignment = .TextAlignment
            OtherRefTaskText = Globals.PresentationPro.Defaults.MSPImportDefaults.OtherRefTaskText
        End With

        With Globals.PresentationPro.Defaults.ReferenceMilestoneDefaults(TaskReferenceType.Baseline)
            HasBaselineRefMilestone = False
            BaselineRefMSShapeStyle = .ShapeStyle
            BaselineRefMSRelativeSizePercentage = .RelativeSize
            BaselineRefMSShapeColorRGB = ColorUtilities.ARGBToRGB(.FillColorARGB)
            BaselineRefMSTextAlignment = .TextAlignment
            HasBaselineRefMSConnector = .AddConnectingLine
            BaselineRefMSText = Globals.PresentationPro.Defaults.MSPImportDefaults.BaselineRefMSText
        End With

        With Globals.PresentationPro.Defaults.ReferenceMilestoneDefaults(TaskReferenceType.Deadline)
            HasDeadlineRefMilestone = False
            DeadlineRefMSShapeStyle = .ShapeStyle
            DeadlineRefMSRelativeSizePercentage = .RelativeSize
            DeadlineRefMSShapeColorRGB = ColorUtilities.ARGBToRGB(.FillColorARGB)
            DeadlineRefMSTextAlignment = .TextAlignment
            HasDeadlineRefMSConnector = .AddConnectingLine
            DeadlineRefMSText = Globals.PresentationPro.Defaults.MSPImportDefaults.DeadlineRefMSText
        End With

        With Globals.PresentationPro.Defaults.ReferenceMilestoneDefaults(TaskReferenceType.Other)
            HasOtherRefMilestone = False
            OtherRefMSDate = Now
            OtherRefMSDateField = Globals.PresentationPro.Defaults.MSPImportDefaults.OtherRefMSDateField
            OtherRefMSShapeStyle = .ShapeStyle
            OtherRefMSRelativeSizePercentage = .RelativeSize
            OtherRefMSShapeColorRGB = ColorUtilities.ARGBToRGB(.FillColorARGB)
            OtherRefMSTextAlignment = .TextAlignment
            HasOtherRefMSConnector = .AddConnectingLine
            OtherRefMSText = Globals.PresentationPro.Defaults.MSPImportDefaults.OtherRefMSText
        End With
    End Sub

    ''' <summary>
    ''' Holds the attached progress bar; SetAdditionalShapeDefaults never touches it, so resetting
    ''' the defaults keeps an attached bar.
    ''' </summary>
    Private _progBar As ProgressBar = Nothing

    Public ReadOnly Property ProgBar() As ProgressBar
        Get
            ' Returns Nothing until AddProgressBar has been called.
            Return _progBar
        End Get
    End Property

    Public Sub AddProgressBar(ByVal progBar As ProgressBar)
        ' Replaces any previously attached bar; passing Nothing detaches it.
        _progBar = progBar
    End Sub
End Class
