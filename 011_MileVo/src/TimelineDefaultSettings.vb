Imports System.Globalization
Imports Microsoft.Win32
Imports FentaLin

''' <summary>
''' Timeline defaults, each property reading and writing one value under RegistryPath.
''' </summary>
Public Class TimelineDefaultSettings
    Inherits DefaultSettings
    ''' <summary>
    ''' TimelineFormat, QuarterFormat and MonthFormat are plain strings. Their defaults "Monthly",
    ''' "Q#-yyyy" and "MM - number" are stored as written, and nothing in this class reads meaning
    ''' into them.
    ''' </summary>
    Public Property TimelineFormat As String
        Get
            Return GetRegistryKeyValue("TimelineFormat", "Monthly")
        End Get
        Set(value As String)
            SaveRegistryKeyValue("TimelineFormat", value)
        End Set
    End Property

    ''' <summary>
    ''' AddYearLabels defaults to True here and in the seeding call.
    ''' </summary>
    Public Property AddYearLabels As Boolean
        Get
            Return GetRegistryKeyValue("AddYearLabels", True)
        End Get
        Set(value As Boolean)
            SaveRegistryKeyValue("AddYearLabels", value)
        End Set
    End Property
    Public Property QuarterFormat As String
        Get
            Return GetRegistryKeyValue("QuarterFormat", "Q#-yyyy")
        End Get
        Set(value As String)
            SaveRegistryKeyValue("QuarterFormat", value)
        End Set
    End Property
    Public Property MonthFormat As String
        Get
            Return GetRegistryKeyValue("MonthFormat", "MM - number")
        End Get
        Set(value As String)
            SaveRegistryKeyValue("MonthFormat", value)
        End Set
    End Property
    ''' <summary>
    ''' The DayFormat fallback is always the en-US "MMM-d". The seeded value depends on the culture:
    ''' non-en-US cultures get "d-MMM".
    ''' </summary>
    Public Property DayFormat As String
        Get
            Return GetRegistryKeyValue("DayFormat", "MMM-d")
        End Get
        Set(value As String)
            SaveRegistryKeyValue("DayFormat", value)
        End Set
    End Property
    ''' <summary>
    ''' Unlike DayFormat, this fallback checks CurrentCulture.Name on every read. It uses the same
    ''' en-US or other split as the seeding code.
    ''' </summary>
    Public Property HourFormat As String
        Get
            Return GetRegistryKeyValue("HourFormat", If(CultureInfo.CurrentCulture.Name = "en-US", "hh:00", "HH:00"))
        End Get
        Set(value As String)
            SaveRegistryKeyValue("HourFormat", value)
        End Set
    End Property
    ''' <summary>
    ''' LeftMargin and RightMargin both default to 1.0. The two share a value but use separate keys.
    ''' </summary>
    Public Property LeftMargin As Double
        Get
            Return GetRegistryKeyValue("LeftMargin", 1.0)
        End Get
        Set(value As Double)
            SaveRegistryKeyValue("LeftMargin", value)
        End Set
    End Property
    Public Property RightMargin As Double
        Get
            Return GetRegistryKeyValue("RightMargin", 1.0)
        End Get
        Set(value As Double)
            SaveRegistryKeyValue("RightMargin", value)
        End Set
    End Property
    Public Property TopMargin As Double
        Get
            Return GetRegistryKeyValue("TopMargin", 0.5)
        End Get
        Set(value As Double)
            SaveRegistryKeyValue("TopMargin", value)
        End Set
    End Property
    ''' <summary>
    ''' IncrementHeight defaults to 0.25, half the 0.5 TopMargin default. All four size settings are
    ''' Doubles.
    ''' </summary>
    Public Property IncrementHeight As Double
        Get
            Return GetRegistryKeyValue("IncrementHeight", 0.25)
        End Get
        Set(value As Double)
            SaveRegistryKeyValue("IncrementHeight", value)
        End Set
    End Property

    ''' <summary>
    ''' AddVerticalGrid defaults to True, as do AddYearLabels and ContrastingShades.
    ''' </summary>
    Public Property AddVerticalGrid As Boolean
        Get
            Return GetRegistryKeyValue("AddVerticalGrid", True)
        End Get
        Set(value As Boolean)
            SaveRegistryKeyValue("AddVerticalGrid", value)
        End Set
    End Property
    ''' <summary>
    ''' VerticalGridHeight is descriptive text, not a number, and it is stored as that text.
    ''' </summary>
    Public Property VerticalGridHeight As String
        Get
            Return GetRegistryKeyValue("VerticalGridHeight", "Page height minus 1/2 inch")
        End Get
        Set(value As String)
            SaveRegistryKeyValue("VerticalGridHeight", value)
        End Set
    End Property

    ''' <summary>
    ''' Stored as the enum's underlying integer and converted on read.
    ''' </summary>
    Public Property GLFrequency As FentaLin.Timeline.GridlineFrequency
        Get
            ' The key is "GridlineFrequency", not the property name GLFrequency. Lookups and the
            ' seeding call must use the key.
            Return GetRegistryKeyValue("GridlineFrequency", FentaLin.Timeline.GridlineFrequency.EveryMonth)
        End Get
        Set(value As FentaLin.Timeline.GridlineFrequency)
            SaveRegistryKeyValue("GridlineFrequency", value)
        End Set
    End Property
    ''' <summary>
    ''' The seeded value and the getter fallback come from different sources. Seeding converts
    ''' RGB(191, 191, 191), which is 191 + 191×256 + 191×65536 = 12566463, while the fallback reads
    ''' the Timeline entry in Globals.
    ''' </summary>
    Public Property GridColorARGB As Integer
        Get
            ' The fallback comes from the "Timeline" entry of Globals.PresentationPro.Defaults, so
            ' reading this property needs that collection to be set up.
            Return GetRegistryKeyValue("GridColorARGB", Globals.PresentationPro.Defaults("Timeline").OutlineColorARGB)
        End Get
        Set(value As Integer)
            SaveRegistryKeyValue("GridColorARGB", value)
        End Set
    End Property
    Public Property ContrastingShades As Boolean
        Get
            Return GetRegistryKeyValue("ContrastingShades", True)
        End Get
        Set(value As Boolean)
            SaveRegistryKeyValue("ContrastingShades", value)
        End Set
    End Property
    ''' <summary>
    ''' Seeding runs on every construction, so each instance makes fifteen SetupDefaultRegistryKey
    ''' calls.
    ''' </summary>
    Public Sub New()
        ' Assigned before the keys are seeded; keep this order.
        RegistryPath = "Software\CyraVik\Presentation Professional\Default Settings\Default Timeline Settings"
        SetupDefaultRegistryKeys()

    End Sub

    ''' <summary>
    ''' Fifteen keys are seeded here. Two of them, DayFormat and HourFormat, depend on
    ''' CurrentCulture.Name at construction time.
    ''' </summary>
    Private Sub SetupDefaultRegistryKeys()
        SetupDefaultRegistryKey("TimelineFormat", "Monthly")
        SetupDefaultRegistryKey("AddYearLabels", True)
        SetupDefaultRegistryKey("QuarterFormat", "Q#-yyyy")
        SetupDefaultRegistryKey("MonthFormat", "MM - number")
        ' Month names follow the current culture. For March 7, en-US seeds "Mar-7" while other
        ' cultures seed "7-Mar". Hours show 15:00 as 03:00 in en-US and 15:00 elsewhere.
        If CultureInfo.CurrentCulture.Name = "en-US" Then
            SetupDefaultRegistryKey("DayFormat", "MMM-d")
            SetupDefaultRegistryKey("HourFormat", "hh:00")

        Else
            SetupDefaultRegistryKey("DayFormat", "d-MMM")
            SetupDefaultRegistryKey("HourFormat", "HH:00")

        End If

        ' LeftMargin, RightMargin, TopMargin and IncrementHeight repeat the literals passed to
        ' their getters. Keep each pair equal.
        SetupDefaultRegistryKey("LeftMargin", 1.0)
        SetupDefaultRegistryKey("RightMargin", 1.0)
        SetupDefaultRegistryKey("TopMargin", 0.5)
        SetupDefaultRegistryKey("IncrementHeight", 0.25)
        SetupDefaultRegistryKey("AddVerticalGrid", True)
        SetupDefaultRegistryKey("VerticalGridHeight", "Page height minus 1/2 inch")
        ' The enum value is passed directly, and the GLFrequency summary says it is stored as the
        ' enum's underlying integer.
        SetupDefaultRegistryKey("GridlineFrequency", FentaLin.Timeline.GridlineFrequency.EveryMonth)
        ' VB's RGB returns an OLE color with red in the low byte, so it is converted to ARGB like
        ' the other color settings. With 191 in every channel the byte order does not change the
        ' color.
        SetupDefaultRegistryKey("GridColorARGB", ColorUtilities.RGBtoARGB(RGB(191, 191, 191)))

        ' ContrastingShades is seeded last with True, the same value as its getter's fallback.
        SetupDefaultRegistryKey("ContrastingShades", True)

    End Sub
End Class
