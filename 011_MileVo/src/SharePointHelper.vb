' Recognizes SharePoint and OneDrive web addresses and maps them onto folders synced by the
' OneDrive client, using account entries read from the current user's registry.
' ConvertSharePointUrlToLocalPath depends on GetOneDriveLocalPaths, which builds a dictionary from
' each account's CID value to its UserFolder. The first key found inside the URL picks the base
' folder, and the URL's path is then appended to it.
Imports System.Text.RegularExpressions
Imports Microsoft.Win32

Friend Module SharePointHelper

    Public Function IsSharePointUrl(filePath As String) As Boolean
        Dim uriResult As Uri

        ' Input that is not an absolute URI returns False without testing either pattern.
        If Uri.TryCreate(filePath, UriKind.Absolute, uriResult) Then
            Dim sharePointPattern As String = "^https:\/\/[a-zA-Z0-9\-]+\.sharepoint\.com\/($|sites\/|personal\/)"
            Dim personalOneDrivePattern As String = "^https:\/\/onedrive\.live\.com\/"
            If Regex.IsMatch(filePath, sharePointPattern, RegexOptions.IgnoreCase) Then
                Return True
            End If
            If Regex.IsMatch(filePath, personalOneDrivePattern, RegexOptions.IgnoreCase) Then
                Return True
            End If
        End If

        Return False
    End Function

    Public Function IsSharePointUrlConnectedToOneDrive(sharePointUrl As String) As Boolean
    End Function

    Public Function ConvertSharePointUrlToLocalPath(sharePointUrl As String) As String
        Dim oneDriveLocalPaths As Dictionary(Of String, String) = GetOneDriveLocalPaths()
        ' This also fires when reading the registry failed, because GetOneDriveLocalPaths swallows
        ' the error and returns an empty dictionary.
        If oneDriveLocalPaths.Count = 0 Then
            Throw New Exception("No OneDrive paths found.")
        End If

        ' Logic to match sharePointUrl with a local path from the dictionary
        Dim baseLocalPath As String = Nothing
        For Each kvp As KeyValuePair(Of String, String) In oneDriveLocalPaths
            ' The match is a case-sensitive substring test, and the first match in dictionary
            ' order wins.
            If sharePointUrl.Contains(kvp.Key) Then
                baseLocalPath = kvp.Value
                Exit For
            End If
        Next

        If String.IsNullOrEmpty(baseLocalPath) Then
            Throw New Exception("No matching OneDrive folder found for the given SharePoint URL.")
        End If

        ' Extract the relative path from the SharePoint URL
        Dim sharePointUri As New Uri(sharePointUrl)

        ' Each Replace is case-sensitive and removes every occurrence of its segment, not just a
        ' leading one; forward slashes then become backslashes.
        Dim relativePath As String = sharePointUri.AbsolutePath.Replace("/personal/", "").Replace("/documents/", "").Replace("/", "\")
        ' Combine the base local path with the relative path
        Return IO.Path.Combine(baseLocalPath, relativePath)
    End Function

    Private Function GetOneDriveLocalPaths() As Dictionary(Of String, String)
        Dim localPaths As New Dictionary(Of String, String)()

        ' Registry errors are written to the console, and an empty or partial dictionary is
        ' returned instead of an exception.
        Try
            ' A missing Accounts key leaves the dictionary empty.
            Using key As Microsoft.Win32.RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\OneDrive\Accounts")
                If key IsNot Nothing Then
                    For Each accountKeyName As String In key.GetSubKeyNames()
                        Using accountKey As Microsoft.Win32.RegistryKey = key.OpenSubKey(accountKeyName)
                            If accountKey IsNot Nothing Then
                                Dim userFolder As Object = accountKey.GetValue("UserFolder")
                                '' Becareful this is the CID and not the DefaultFolder (hex value) needs to be checked prior to calling this function foe the most part
                                Dim CID As Object = accountKey.GetValue("CID")
                                If userFolder IsNot Nothing AndAlso CID IsNot Nothing Then
                                    ' Assigning through the indexer lets a later account with the
                                    ' same CID overwrite an earlier one instead of throwing.
                                    localPaths(CID.ToString()) = userFolder.ToString()
                                End If
                            End If
                        End Using
                    Next
                End If
            End Using
        Catch ex As Exception
            ' Handle exceptions
            Console.WriteLine("Error accessing registry: " & ex.Message)
        End Try

        Return localPaths
    End Function

End Module
