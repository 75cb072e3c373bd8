''' <summary>
''' Supplies subclasses with typed settings storage under HKEY_CURRENT_USER, with String, Boolean,
''' Int32 and Double overloads of each operation. SetupDefaultRegistryKey first makes sure the key
''' at RegistryPath exists. It then writes the given value only when no value of that name is there
''' yet, so values the user already saved are kept. GetRegistryKeyValue reads a value and falls back
''' to the supplied default. SaveRegistryKeyValue overwrites a value unconditionally. RegistryPath
''' must be set by the subclass before any of these are called.
''' </summary>
Public MustInherit Class DefaultSettings
    ''' <summary>
    ''' Key path relative to HKEY_CURRENT_USER, without the hive prefix; every method prepends
    ''' "HKEY_CURRENT_USER\" itself.
    ''' </summary>
    Protected RegistryPath As String

    Protected Sub SetupDefaultRegistryKey(KeyName As String, Setting As String)
        Dim rootKey As Microsoft.Win32.RegistryKey

        ' OpenSubKey opens read-only and returns Nothing when the key is missing, which is the
        ' signal to create it.
        rootKey = My.Computer.Registry.CurrentUser.OpenSubKey(RegistryPath)
        If rootKey Is Nothing Then
            rootKey = My.Computer.Registry.CurrentUser.CreateSubKey(RegistryPath)
        End If
        ' The handle is only needed to ensure the key exists, so it is closed at once; the write
        ' below goes through Registry.SetValue by full path.
        If rootKey IsNot Nothing Then rootKey.Close()

        ' Presence is tested with the String overload and a sentinel default, which works for
        ' every value type. A stored string equal to the sentinel text is treated as absent and
        ' replaced.
        If GetRegistryKeyValue(KeyName, "Does not exist") = "Does not exist" Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & RegistryPath, KeyName, Setting)
        End If
    End Sub

    Protected Sub SetupDefaultRegistryKey(KeyName As String, Setting As Boolean)
        Dim rootKey As Microsoft.Win32.RegistryKey

        rootKey = My.Computer.Registry.CurrentUser.OpenSubKey(RegistryPath)
        If rootKey Is Nothing Then
            rootKey = My.Computer.Registry.CurrentUser.CreateSubKey(RegistryPath)
        End If
        If rootKey IsNot Nothing Then rootKey.Close()

        If GetRegistryKeyValue(KeyName, "Does not exist") = "Does not exist" Then
            ' Registry.SetValue stores a Boolean as a string such as "True", which CBool in the
            ' Boolean getter converts back.
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & RegistryPath, KeyName, Setting)
        End If
    End Sub

    Protected Sub SetupDefaultRegistryKey(KeyName As String, Setting As Int32)
        Dim rootKey As Microsoft.Win32.RegistryKey

        rootKey = My.Computer.Registry.CurrentUser.OpenSubKey(RegistryPath)
        If rootKey Is Nothing Then
            rootKey = My.Computer.Registry.CurrentUser.CreateSubKey(RegistryPath)
        End If
        If rootKey IsNot Nothing Then rootKey.Close()

        If GetRegistryKeyValue(KeyName, "Does not exist") = "Does not exist" Then
            ' An Int32 is stored as a DWORD value, unlike the other overloads, which store
            ' strings.
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & RegistryPath, KeyName, Setting)
        End If
    End Sub

    Protected Sub SetupDefaultRegistryKey(KeyName As String, Setting As Double)
        Dim rootKey As Microsoft.Win32.RegistryKey

        rootKey = My.Computer.Registry.CurrentUser.OpenSubKey(RegistryPath)
        If rootKey Is Nothing Then
            rootKey = My.Computer.Registry.CurrentUser.CreateSubKey(RegistryPath)
        End If
        If rootKey IsNot Nothing Then rootKey.Close()

        If GetRegistryKeyValue(KeyName, "Does not exist") = "Does not exist" Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & RegistryPath, KeyName, Setting)
        End If
    End Sub

    Protected Function GetRegistryKeyValue(KeyName As String, DefaultSetting As String) As String
        ' Returns DefaultSetting when the named value is absent. For example, a missing "Name"
        ' with default "x" yields "x".
        GetRegistryKeyValue = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & RegistryPath & "\", KeyName, DefaultSetting).ToString
    End Function

    Protected Function GetRegistryKeyValue(KeyName As String, DefaultSetting As Boolean) As Boolean
        GetRegistryKeyValue = CBool(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & RegistryPath & "\", KeyName, DefaultSetting))
    End Function

    Protected Function GetRegistryKeyValue(KeyName As String, DefaultSetting As Int32) As Integer
        ' For example, GetRegistryKeyValue("Size", 10) returns 10 when "Size" is absent, or the
        ' stored DWORD otherwise.
        GetRegistryKeyValue = CInt(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & RegistryPath & "\", KeyName, DefaultSetting))
    End Function

    Protected Function GetRegistryKeyValue(KeyName As String, DefaultSetting As Double) As Double
        GetRegistryKeyValue = CDbl(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & RegistryPath & "\", KeyName, DefaultSetting))
    End Function

    Protected Sub SaveRegistryKeyValue(KeyName As String, Setting As String)
        ' Overwrites any existing value, unlike SetupDefaultRegistryKey.
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & RegistryPath, KeyName, Setting)
    End Sub

    Protected Sub SaveRegistryKeyValue(KeyName As String, Setting As Boolean)
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & RegistryPath, KeyName, Setting)
    End Sub

    Protected Sub SaveRegistryKeyValue(KeyName As String, Setting As Int32)
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & RegistryPath, KeyName, Setting)
    End Sub

    Protected Sub SaveRegistryKeyValue(KeyName As String, Setting As Double)
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & RegistryPath, KeyName, Setting)
    End Sub
End Class
