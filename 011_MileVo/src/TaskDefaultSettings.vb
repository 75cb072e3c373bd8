Imports System.Globalization
Imports Microsoft.Win32

''' <summary>
''' Task defaults, each property reading and writing one value under RegistryPath.
''' </summary>
Public Class TaskDefaultSettings
    Inherits DefaultSettings
    ''' <summary>
    ''' TaskType, TextAlignment and GanttLineStyle hold free text. "Task", "Auto" and "Dashed" are
    ''' stored exactly as written, and nothing in this class checks a string passed to a setter.
    ''' </summary>
    Public Property TaskType As String
        Get
            Return GetRegistryKeyValue("TaskType", "Task")
        End Get
        Set(value As String)
            SaveRegistryKeyValue("TaskType", value)
        End Set
    End Property
    Public Property TextAlignment As String
        Get
            Return GetRegistryKeyValue("TextAlignment", "Auto")
        End Get
        Set(value As String)
            SaveRegistryKeyValue("TextAlignment", value)
        End Set
    End Property
    ''' <summary>
    ''' DisplayGantt starts as False in both the getter and the seeding call.
    ''' </summary>
    Public Property DisplayGantt As Boolean
        Get
            Return GetRegistryKeyValue("DisplayGantt", False)
        End Get
        Set(value As Boolean)
            SaveRegistryKeyValue("DisplayGantt", value)
        End Set
    End Property
    Public Property GanttLineStyle As String
        Get
            Return GetRegistryKeyValue("GanttLineStyle", "Dashed")
        End Get
        Set(value As String)
            SaveRegistryKeyValue("GanttLineStyle", value)
        End Set
    End Property
    Public Property GanttLineColorARGB As Integer
        Get
            Return GetRegistryKeyValue("GanttLineColorARGB", Color.Black.ToArgb)
        End Get
        Set(value As Integer)
            SaveRegistryKeyValue("GanttLineColorARGB", value)
        End Set
    End Property
    ''' <summary>
    ''' The 0.5 default matches Swimlane's OutlineWidth. Like the other size settings, it is a
    ''' Double.
    ''' </summary>
    Public Property GanttLineWidth As Double
        Get
            Return GetRegistryKeyValue("GanttLineWidth", 0.5)
        End Get
        Set(value As Double)
            SaveRegistryKeyValue("GanttLineWidth", value)
        End Set
    End Property
    ''' <summary>
    ''' This TopMargin (0.25) and TimelineDefaultSettings.TopMargin (0.5) share a key name. Each
    ''' class sets its own RegistryPath in its constructor.
    ''' </summary>
    Public Property TopMargin As Double
        Get
            Return GetRegistryKeyValue("TopMargin", 0.25)
        End Get
        Set(value As Double)
            SaveRegistryKeyValue("TopMargin", value)
        End Set
    End Property
    ''' <summary>
    ''' TaskHeight defaults to 0.15, which is smaller than TopMargin's 0.25. Both are Doubles in the
    ''' getters and the seeding calls.
    ''' </summary>
    Public Property TaskHeight As Double
        Get
            Return GetRegistryKeyValue("TaskHeight", 0.15)
        End Get
        Set(value As Double)
            SaveRegistryKeyValue("TaskHeight", value)
        End Set
    End Property
    ''' <summary>
    ''' The four start and finish display flags, left and right, all default to False. Each has its
    ''' own key, so any combination can be stored.
    ''' </summary>
    Public Property DisplayStartLeft As Boolean
        Get
            Return GetRegistryKeyValue("DisplayStartLeft", False)
        End Get
        Set(value As Boolean)
            SaveRegistryKeyValue("DisplayStartLeft", value)
        End Set
    End Property

    Public Property DisplayStartRight As Boolean
        Get
            Return GetRegistryKeyValue("DisplayStartRight", False)
        End Get
        Set(value As Boolean)
            SaveRegistryKeyValue("DisplayStartRight", value)
        End Set
    End Property

    Public Property DisplayFinishLeft As Boolean
        Get
            Return GetRegistryKeyValue("DisplayFinishLeft", False)
        End Get
        Set(value As Boolean)
            SaveRegistryKeyValue("DisplayFinishLeft", value)
        End Set
    End Property

    Public Property DisplayFinishRight As Boolean
        Get
            Return GetRegistryKeyValue("DisplayFinishRight", False)
        End Get
        Set(value As Boolean)
            SaveRegistryKeyValue("DisplayFinishRight", value)
        End Set
    End Property

    ''' <summary>
    ''' These are .NET custom date formats. "/" and ":" are replaced by the current culture's
    ''' separators, and "00" is copied literally.
    ''' </summary>
    Public Property ShortDateFormat As String
        Get
            ' For March 7, "M/d" gives 3/7 in en-US.
            Return GetRegistryKeyValue("ShortDateFormat", "M/d")
        End Get
        Set(value As String)
            SaveRegistryKeyValue("ShortDateFormat", value)
        End Set
    End Property
    ''' <summary>
    ''' The three date format getters always fall back to the en-US forms. On other cultures,
    ''' SetupDefaultRegistryKeys seeds the day-first, 24-hour forms instead, so the seeded values
    ''' and the getter fallbacks differ there.
    ''' </summary>
    Public Property DailyDateFormat As String
        Get
            ' At 15:30 on March 7 this gives 3/7-03:00. "hh" is the 12-hour clock with no AM/PM
            ' marker.
            Return GetRegistryKeyValue("DailyDateFormat", "M/d-hh:00")
        End Get
        Set(value As String)
            SaveRegistryKeyValue("DailyDateFormat", value)
        End Set
    End Property
    Public Property HourlyDateFormat As String
        Get
            ' At 15:30 this gives 03:00.
            Return GetRegistryKeyValue("HourlyDateFormat", "hh:00")
        End Get
        Set(value As String)
            SaveRegistryKeyValue("HourlyDateFormat", value)
        End Set
    End Property

    ''' <summary>
    ''' Constructing an instance also seeds, so every new TaskDefaultSettings makes the fifteen
    ''' seeding calls.
    ''' </summary>
    Public Sub New()
        ' Assigned before the keys are seeded; keep this order.
        RegistryPath = "Software\CyraVik\Presentation Professional\Default Settings\Default Task Settings"
        SetupDefaultRegistryKeys()
    End Sub
    ''' <summary>
    ''' The culture is read from CurrentCulture.Name at construction time. Only the three date
    ''' formats depend on it; the other twelve keys are seeded the same way everywhere.
    ''' </summary>
    Private Sub SetupDefaultRegistryKeys()
        SetupDefaultRegistryKey("TaskType", "Task")
        SetupDefaultRegistryKey("TextAlignment", "Auto")
        SetupDefaultRegistryKey("DisplayGantt", False)
        SetupDefaultRegistryKey("GanttLineStyle", "Dashed")
        SetupDefaultRegistryKey("GanttLineColorARGB", Color.Black.ToArgb)
        SetupDefaultRegistryKey("GanttLineWidth", 0.5)
        SetupDefaultRegistryKey("TopMargin", 0.25)
        SetupDefaultRegistryKey("TaskHeight", 0.15)
        SetupDefaultRegistryKey("DisplayStartLeft", False)
        SetupDefaultRegistryKey("DisplayStartRight", False)
        SetupDefaultRegistryKey("DisplayFinishLeft", False)
        SetupDefaultRegistryKey("DisplayFinishRight", False)
        ' Only en-US gets month-first dates and 12-hour times. Every other culture, other English
        ' ones included, gets day-first dates and the 24-hour "HH", so 15:30 on March 7 shows as
        ' 7/3-15:00.
        If System.Globalization.CultureInfo.CurrentCulture.Name = "en-US" Then
            ' In en-US the "/" becomes that culture's separator, so March 7 gives 3/7.
            SetupDefaultRegistryKey("ShortDateFormat", "M/d")
            SetupDefaultRegistryKey("DailyDateFormat", "M/d-hh:00")
            SetupDefaultRegistryKey("HourlyDateFormat", "hh:00")
        Else
            ' March 7 gives 7/3 where the separator is "/", and 7.3 under de-DE, whose date
            ' separator is ".".
            SetupDefaultRegistryKey("ShortDateFormat", "d/M")
            SetupDefaultRegistryKey("DailyDateFormat", "d/M-HH:00")
            ' At 9:30 "HH:00" gives 09:00, and at 15:30 it gives 15:00. The minutes are always the
            ' literal 00.
            SetupDefaultRegistryKey("HourlyDateFormat", "HH:00")
        End If

    End Sub
End Class
