''' <summary>
''' Holds the default choices for importing a project schedule, each kept as a value in the registry
''' rather than in a field. Every property getter reads its value by name through the inherited
''' GetRegistryKeyValue, passing a fallback default, and every setter writes straight back through
''' SaveRegistryKeyValue, so a change is stored at once with no separate save step. The constructor
''' assigns the registry location first and then passes each default to SetupDefaultRegistryKey.
''' SettingsTemplate.DeleteDefaultSettingsRegistryKeys removes a subkey of the same name when a
''' template is loaded or the defaults are restored.
''' </summary>
Public Class MSPImportDefaultSettings : Inherits DefaultSettings

    ''' <summary>
    ''' The fallback "Unique ID" passed to the getter equals the value given for this key in
    ''' SetupDefaultRegistryKeys, and the same pairing holds for every key seeded there, so a
    ''' changed default has to be edited in both places to keep a missing value and a seeded value
    ''' in agreement.
    ''' </summary>
    Public Property FieldToMatchShapes() As String
        Get
            Return GetRegistryKeyValue("FieldToMatchShapes", "Unique ID")
        End Get
        Set(ByVal value As String)
            SaveRegistryKeyValue("FieldToMatchShapes", value)
        End Set
    End Property

    Public Property FieldToCodeShapes() As String
        Get
            Return GetRegistryKeyValue("FieldToCodeShapes", "Auto")
        End Get
        Set(ByVal value As String)
            SaveRegistryKeyValue("FieldToCodeShapes", value)
        End Set
    End Property

    ''' <summary>
    ''' Boolean flags use the same read and write calls as the text values, with the fallback passed
    ''' as a Boolean literal, here False.
    ''' </summary>
    Public Property ImportAsMilestones() As Boolean
        Get
            Return GetRegistryKeyValue("ImportAsMilestones", False)
        End Get
        Set(ByVal value As Boolean)
            SaveRegistryKeyValue("ImportAsMilestones", value)
        End Set
    End Property

    Public Property MilestoneDate() As String
        Get
            Return GetRegistryKeyValue("MilestoneDate", "Finish")
        End Get
        Set(ByVal value As String)
            SaveRegistryKeyValue("MilestoneDate", value)
        End Set
    End Property

    ''' <summary>
    ''' This is the only flag among these properties whose fallback and seeded value are True, so
    ''' legends stay on unless a stored value turns them off.
    ''' </summary>
    Public Property AddLegends() As Boolean
        Get
            Return GetRegistryKeyValue("AddLegends", True)
        End Get
        Set(ByVal value As Boolean)
            SaveRegistryKeyValue("AddLegends", value)
        End Set
    End Property

    Public Property AddTaskAndMilestoneCompleteLegends() As Boolean
        Get
            Return GetRegistryKeyValue("AddTaskAndMilestoneCompleteLegends", False)
        End Get
        Set(ByVal value As Boolean)
            SaveRegistryKeyValue("AddTaskAndMilestoneCompleteLegends", value)
        End Set
    End Property

    Public Property TaskDisplayText() As String
        Get
            Return GetRegistryKeyValue("TaskDisplayText", "Name")
        End Get
        Set(ByVal value As String)
            SaveRegistryKeyValue("TaskDisplayText", value)
        End Set
    End Property

    Public Property SummaryDisplayText() As String
        Get
            Return GetRegistryKeyValue("SummaryDisplayText", "Name")
        End Get
        Set(ByVal value As String)
            SaveRegistryKeyValue("SummaryDisplayText", value)
        End Set
    End Property

    Public Property MilestoneDisplayText() As String
        Get
            Return GetRegistryKeyValue("MilestoneDisplayText", "Name")
        End Get
        Set(ByVal value As String)
            SaveRegistryKeyValue("MilestoneDisplayText", value)
        End Set
    End Property

    Public Property ProgressBarPctCompleteField() As String
        Get
            Return GetRegistryKeyValue("ProgressBarPctCompleteField", "% Complete")
        End Get
        Set(ByVal value As String)
            SaveRegistryKeyValue("ProgressBarPctCompleteField", value)
        End Set
    End Property

    ''' <summary>
    ''' BaselineRefTaskText and BaselineRefMSText both fall back to "BL" but are stored under
    ''' separate keys, so changing one leaves the other as it was.
    ''' </summary>
    Public Property BaselineRefTaskText() As String
        Get
            Return GetRegistryKeyValue("BaselineRefTaskText", "BL")
        End Get
        Set(ByVal value As String)
            SaveRegistryKeyValue("BaselineRefTaskText", value)
        End Set
    End Property

    ''' <summary>
    ''' Stored under "RefTaskStartField", not under the property's own name; any code that reads,
    ''' seeds or deletes this value by key must use that string, as SetupDefaultRegistryKeys does.
    ''' </summary>
    Public Property OtherRefTaskStartField() As String
        Get
            Return GetRegistryKeyValue("RefTaskStartField", "Start1")
        End Get
        Set(ByVal value As String)
            SaveRegistryKeyValue("RefTaskStartField", value)
        End Set
    End Property

    ''' <summary>
    ''' Likewise stored under "RefTaskFinishField". Together with the start field this pair defaults
    ''' to Start1 and Finish1.
    ''' </summary>
    Public Property OtherRefTaskFinishField() As String
        Get
            Return GetRegistryKeyValue("RefTaskFinishField", "Finish1")
        End Get
        Set(ByVal value As String)
            SaveRegistryKeyValue("RefTaskFinishField", value)
        End Set
    End Property

    Public Property OtherRefTaskText() As String
        Get
            Return GetRegistryKeyValue("OtherRefTaskText", "Ref")
        End Get
        Set(ByVal value As String)
            SaveRegistryKeyValue("OtherRefTaskText", value)
        End Set
    End Property

    Public Property BaselineRefMSText() As String
        Get
            Return GetRegistryKeyValue("BaselineRefMSText", "BL")
        End Get
        Set(ByVal value As String)
            SaveRegistryKeyValue("BaselineRefMSText", value)
        End Set
    End Property

    Public Property DeadlineRefMSText() As String
        Get
            Return GetRegistryKeyValue("DeadlineRefMSText", "DL")
        End Get
        Set(ByVal value As String)
            SaveRegistryKeyValue("DeadlineRefMSText", value)
        End Set
    End Property

    Public Property OtherRefMSDateField() As String
        Get
            Return GetRegistryKeyValue("OtherRefMSDateField", "Date1")
        End Get
        Set(ByVal value As String)
            SaveRegistryKeyValue("OtherRefMSDateField", value)
        End Set
    End Property

    Public Property OtherRefMSText() As String
        Get
            Return GetRegistryKeyValue("OtherRefMSText", "Ref")
        End Get
        Set(ByVal value As String)
            SaveRegistryKeyValue("OtherRefMSText", value)
        End Set
    End Property

    Public Property AddProgressBars() As Boolean
        Get
            Return GetRegistryKeyValue("AddProgressBars", False)
        End Get
        Set(ByVal value As Boolean)
            SaveRegistryKeyValue("AddProgressBars", value)
        End Set
    End Property

    Public Property AddBaselineRefTasks() As Boolean
        Get
            Return GetRegistryKeyValue("AddBaselineRefTasks", False)
        End Get
        Set(ByVal value As Boolean)
            SaveRegistryKeyValue("AddBaselineRefTasks", value)
        End Set
    End Property

    Public Property AddOtherRefTasks() As Boolean
        Get
            Return GetRegistryKeyValue("AddOtherRefTasks", False)
        End Get
        Set(ByVal value As Boolean)
            SaveRegistryKeyValue("AddOtherRefTasks", value)
        End Set
    End Property

    Public Property AddBaselineRefMSs() As Boolean
        Get
            Return GetRegistryKeyValue("AddBaselineRefMSs", False)
        End Get
        Set(ByVal value As Boolean)
            SaveRegistryKeyValue("AddBaselineRefMSs", value)
        End Set
    End Property

    Public Property AddDeadlineRefMSs() As Boolean
        Get
            Return GetRegistryKeyValue("AddDeadlineRefMSs", False)
        End Get
        Set(ByVal value As Boolean)
            SaveRegistryKeyValue("AddDeadlineRefMSs", value)
        End Set
    End Property

    Public Property AddOtherRefMilestones() As Boolean
        Get
            Return GetRegistryKeyValue("AddOtherRefMilestones", False)
        End Get
        Set(ByVal value As Boolean)
            SaveRegistryKeyValue("AddOtherRefMilestones", value)
        End Set
    End Property

    ''' <summary>
    ''' RegistryPath is assigned before SetupDefaultRegistryKeys runs, so the seeding calls already
    ''' see this class's own path; swapping the two lines would run them before the path is set.
    ''' </summary>
    Public Sub New()

        ' The last segment matches the "Default MSP Import Settings" subkey that
        ' SettingsTemplate.DeleteDefaultSettingsRegistryKeys removes with DeleteSubKey; renaming
        ' it here alone would leave that delete aimed at the old name while values built up under
        ' the new one.
        RegistryPath = "Software\CyraVik\Presentation Professional\Default Settings\Default MSP Import Settings"

        SetupDefaultRegistryKeys()

    End Sub

    ''' <summary>
    ''' Passes each key name with its default to the inherited SetupDefaultRegistryKey. The names
    ''' must be spelled exactly as in the property accessors above, or a property would read a
    ''' different key from the one seeded here.
    ''' </summary>
    Private Sub SetupDefaultRegistryKeys()

        SetupDefaultRegistryKey("FieldToMatchShapes", "Unique ID")
        SetupDefaultRegistryKey("FieldToCodeShapes", "Auto")
        SetupDefaultRegistryKey("ImportAsMilestones", False)
        SetupDefaultRegistryKey("MilestoneDate", "Finish")
        SetupDefaultRegistryKey("TaskDisplayText", "Name")
        SetupDefaultRegistryKey("SummaryDisplayText", "Name")
        SetupDefaultRegistryKey("MilestoneDisplayText", "Name")
        SetupDefaultRegistryKey("ProgressBarPctCompleteField", "% Complete")
        SetupDefaultRegistryKey("AddLegends", True)
        SetupDefaultRegistryKey("AddTaskAndMilestoneCompleteLegends", False)
        SetupDefaultRegistryKey("BaselineRefTaskText", "BL")
        ' These two names are the ones the OtherRefTaskStartField and OtherRefTaskFinishField
        ' accessors read and write.
        SetupDefaultRegistryKey("RefTaskStartField", "Start1")
        SetupDefaultRegistryKey("RefTaskFinishField", "Finish1")
        SetupDefaultRegistryKey("OtherRefTaskText", "Ref")
        SetupDefaultRegistryKey("BaselineRefMSText", "BL")
        SetupDefaultRegistryKey("DeadlineRefMSText", "DL")
        SetupDefaultRegistryKey("OtherRefMSDateField", "Date1")
        SetupDefaultRegistryKey("OtherRefMSText", "Ref")
        ' The reference task and milestone flags are all seeded as False, matching their getter
        ' fallbacks, so none of those reference items is added until a user turns it on.
        SetupDefaultRegistryKey("AddBaselineRefTasks", False)
        SetupDefaultRegistryKey("AddOtherRefTasks", False)
        SetupDefaultRegistryKey("AddBaselineRefMSs", False)
        SetupDefaultRegistryKey("AddDeadlineRefMSs", False)
        SetupDefaultRegistryKey("AddOtherRefMilestones", False)

    End Sub
End Class
