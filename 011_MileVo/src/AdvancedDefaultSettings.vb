''' <summary>
''' Exposes an AutoShrink flag that reads and writes the value named "AutoShrink" through the
''' DefaultSettings helpers, with a default of True. The constructor sets RegistryPath first and
''' then seeds the default. It seeds only when this subkey cannot be opened under HKEY_CURRENT_USER,
''' so values the user has already saved are kept.
''' </summary>
Public Class AdvancedDefaultSettings
    Inherits DefaultSettings

    Public Property AutoShrink() As Boolean
        Get
            Return GetRegistryKeyValue("AutoShrink", True)
        End Get
        Set(value As Boolean)
            SaveRegistryKeyValue("AutoShrink", value)
        End Set
    End Property

    Public Sub New()
        RegistryPath = "Software\CyraVik\Presentation Professional\Default Settings\Default Advanced Settings"
        SetupDefaultRegistryKeys()
    End Sub

    Private Sub SetupDefaultRegistryKeys()
        Dim existingKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(RegistryPath)
        If existingKey IsNot Nothing Then existingKey.Close()
        If existingKey Is Nothing Then
            SetupDefaultRegistryKey("AutoShrink", True)

        End If
    End Sub

End Class
