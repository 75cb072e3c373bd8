Imports Microsoft.Win32

''' <summary>
''' Swimlane defaults, each property reading and writing one value under RegistryPath.
''' </summary>
Public Class SwimlaneDefaultSettings
    Inherits DefaultSettings
    ''' <summary>
    ''' Each getter passes the same key and default that SetupDefaultRegistryKeys seeds for it. A
    ''' default changed here must be changed there too, and the key string must be spelled the same
    ''' in the getter, the setter and the seeding call.
    ''' </summary>
    Public Property VerticalText As Boolean
        Get
            Return GetRegistryKeyValue("VerticalText", False)
        End Get
        Set(value As Boolean)
            SaveRegistryKeyValue("VerticalText", value)
        End Set
    End Property
    ''' <summary>
    ''' The class keeps no field of its own. Each read calls GetRegistryKeyValue and each assignment
    ''' calls SaveRegistryKeyValue, so every access goes through the base class helpers.
    ''' </summary>
    Public Property Gradient As Boolean
        Get
            Return GetRegistryKeyValue("Gradient", False)
        End Get
        Set(value As Boolean)
            SaveRegistryKeyValue("Gradient", value)
        End Set
    End Property
    ''' <summary>
    ''' The literal -6503 appears twice, here and in SetupDefaultRegistryKeys, and the two must stay
    ''' equal.
    ''' </summary>
    Public Property SwimlaneFillColorARGB As Integer
        Get
            ' Colors are stored as signed ARGB integers, so any opaque color, with alpha 255, is a
            ' negative number.
            Return GetRegistryKeyValue("SwimlaneFillColorARGB", -6503)
        End Get
        Set(value As Integer)
            SaveRegistryKeyValue("SwimlaneFillColorARGB", value)
        End Set
    End Property
    Public Property Outline As Boolean
        Get
            Return GetRegistryKeyValue("Outline", True)
        End Get
        Set(value As Boolean)
            SaveRegistryKeyValue("Outline", value)
        End Set
    End Property
    Public Property OutlineColorARGB As Integer
        Get
            ' Color.ToArgb returns the same signed Int32 form used by the other ARGB settings.
            Return GetRegistryKeyValue("OutlineColorARGB", Color.Black.ToArgb)
        End Get
        Set(value As Integer)
            SaveRegistryKeyValue("OutlineColorARGB", value)
        End Set
    End Property
    ''' <summary>
    ''' The 0.5 default is the same value that TaskDefaultSettings uses for GanttLineWidth. It is
    ''' written as a Double literal in both the getter and the seeding call.
    ''' </summary>
    Public Property OutlineWidth As Double
        Get
            Return GetRegistryKeyValue("OutlineWidth", 0.5)
        End Get
        Set(value As Double)
            SaveRegistryKeyValue("OutlineWidth", value)
        End Set
    End Property
    Public Property Bevel As Boolean
        Get
            Return GetRegistryKeyValue("Bevel", False)
        End Get
        Set(value As Boolean)
            SaveRegistryKeyValue("Bevel", value)
        End Set
    End Property

    ''' <summary>
    ''' The property and its key are both the lowercase "shadow". Whatever spelling is used, the
    ''' getter, the setter and the seeding call must agree.
    ''' </summary>
    Public Property shadow As Boolean
        Get
            Return GetRegistryKeyValue("shadow", False)
        End Get
        Set(value As Boolean)
            SaveRegistryKeyValue("shadow", value)
        End Set
    End Property

    ''' <summary>
    ''' FontColorARGB and OutlineColorARGB share the default Color.Black.ToArgb but use separate
    ''' keys, so changing one leaves the other as it was.
    ''' </summary>
    Public Property FontColorARGB As Integer
        Get
            Return GetRegistryKeyValue("FontColorARGB", Color.Black.ToArgb)
        End Get
        Set(value As Integer)
            SaveRegistryKeyValue("FontColorARGB", value)
        End Set
    End Property

    ''' <summary>
    ''' The 12.0 literal keeps the default a Double, matching the property type.
    ''' </summary>
    Public Property FontSize As Double
        Get
            Return GetRegistryKeyValue("FontSize", 12.0)
        End Get
        Set(value As Double)
            SaveRegistryKeyValue("FontSize", value)
        End Set
    End Property

    ''' <summary>
    ''' FontBold and Outline are the only Boolean settings in this class whose default is True. The
    ''' other six default to False.
    ''' </summary>
    Public Property FontBold As Boolean
        Get
            Return GetRegistryKeyValue("FontBold", True)
        End Get
        Set(value As Boolean)
            SaveRegistryKeyValue("FontBold", value)
        End Set
    End Property

    Public Property FontItalic As Boolean
        Get
            Return GetRegistryKeyValue("FontItalic", False)
        End Get
        Set(value As Boolean)
            SaveRegistryKeyValue("FontItalic", value)
        End Set
    End Property

    Public Property FontUnderline As Boolean
        Get
            Return GetRegistryKeyValue("FontUnderline", False)
        End Get
        Set(value As Boolean)
            SaveRegistryKeyValue("FontUnderline", value)
        End Set
    End Property

    ''' <summary>
    ''' Seeding runs on every construction, so each new instance makes thirteen
    ''' SetupDefaultRegistryKey calls.
    ''' </summary>
    Public Sub New()
        ' Assigned before the keys are seeded; keep this order.
        RegistryPath = "Software\CyraVik\Presentation Professional\Default Settings\Default Swimlane Settings"
        SetupDefaultRegistryKeys()

    End Sub
    ''' <summary>
    ''' Seeds one value per property. A key name here must match the name used in that property's
    ''' getter and setter, or the seeded value is never read.
    ''' </summary>
    Private Sub SetupDefaultRegistryKeys()
        ' The values are listed in the same order as the properties above. Each one repeats its
        ' getter's second argument, so a new property needs both a getter default and a line here.
        SetupDefaultRegistryKey("VerticalText", False)
        SetupDefaultRegistryKey("Gradient", False)
        SetupDefaultRegistryKey("SwimlaneFillColorARGB", -6503)
        SetupDefaultRegistryKey("Outline", True)
        SetupDefaultRegistryKey("OutlineColorARGB", Color.Black.ToArgb)
        SetupDefaultRegistryKey("OutlineWidth", 0.5)
        SetupDefaultRegistryKey("Bevel", False)
        SetupDefaultRegistryKey("shadow", False)
        SetupDefaultRegistryKey("FontColorARGB", Color.Black.ToArgb)
        SetupDefaultRegistryKey("FontSize", 12.0)
        SetupDefaultRegistryKey("FontBold", True)
        SetupDefaultRegistryKey("FontItalic", False)
        SetupDefaultRegistryKey("FontUnderline", False)

    End Sub
End Class
