' Keeps the status line defaults (style, weight and ARGB color) in the registry through the
' DefaultSettings base. Each getter passes a fallback value along with its key name.
Imports Microsoft.Win32

Public Class StatusLineDefaultSettings
    Inherits DefaultSettings
    Public Property LineStyle As String
        Get
            Return GetRegistryKeyValue("LineStyle", "Dashed")
        End Get
        Set(value As String)
            SaveRegistryKeyValue("LineStyle", value)
        End Set
    End Property
    Public Property LineWeight As Double
        Get
            Return GetRegistryKeyValue("LineWeight", 2.0)
        End Get
        Set(value As Double)
            SaveRegistryKeyValue("LineWeight", value)
        End Set
    End Property
    Public Property LineColorARGB As Integer
        Get
            ' The color is stored as a signed ARGB integer and defaults to red.
            Return GetRegistryKeyValue("LineColorARGB", Color.Red.ToArgb)
        End Get
        Set(value As Integer)
            SaveRegistryKeyValue("LineColorARGB", value)
        End Set
    End Property

    Public Sub New()
        ' RegistryPath must be set before SetupRefDefaultRegistryKeys runs, so that the default
        ' keys are created under this path.
        RegistryPath = "Software\CyraVik\Presentation Professional\Default Settings\Default StatusLine Settings"
        SetupRefDefaultRegistryKeys()
    End Sub
    Private Sub SetupRefDefaultRegistryKeys()
        SetupDefaultRegistryKey("LineColorARGB", Color.Red.ToArgb)
        SetupDefaultRegistryKey("LineWeight", 2.0)
        SetupDefaultRegistryKey("LineStyle", "Dashed")
    End Sub
End Class
