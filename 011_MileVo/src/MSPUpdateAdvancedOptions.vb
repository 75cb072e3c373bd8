''' <summary>
''' Holds the choices for an update pass: every kind of update starts switched off, the text and
''' code field names are taken from the shared import defaults, and extra shape settings sit in a
''' nested options object.
''' </summary>
Public Class MSPUpdateAdvancedOptions
    Public Sub New()
        ' The field names are read from the global import defaults once, when the object is built,
        ' so later changes to those defaults don't reach an existing instance.
        With Globals.PresentationPro.Defaults.MSPImportDefaults
            UpdateTaskTypes = False
            TaskTypeCodeField = .FieldToCodeShapes
            AddLegends = False
            MatchLegends = False
            UpdateShapeText = False
            TaskTextField = .TaskDisplayText
            SummaryTextField = .SummaryDisplayText
            MilestoneTextField = .MilestoneDisplayText
            UpdateShapeDateFields = False
            ' The date fields use fixed strings rather than the defaults; tasks and summaries take
            ' a start/finish pair, while milestones take a single field.
            TaskDateFields = "Start/Finish"
            SummaryDateFields = "Start/Finish"
            MilestoneDateField = "Finish"
        End With

        ' Created here so this field is not Nothing right after construction.
        AdditionalShapeOptions = New AdvancedTaskOptions

    End Sub
    Public UpdateTaskTypes As Boolean
    Public TaskTypeCodeField As String
    Public AddLegends As Boolean
    Public MatchLegends As Boolean
    Public UpdateShapeText As Boolean
    Public TaskTextField As String
    Public SummaryTextField As String
    Public MilestoneTextField As String
    Public UpdateShapeDateFields As Boolean
    Public TaskDateFields As String
    Public SummaryDateFields As String
    Public MilestoneDateField As String

    Public AdditionalShapeOptions As AdvancedTaskOptions
End Class
