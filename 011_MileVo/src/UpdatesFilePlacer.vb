Imports System.IO
Imports CyraVik.Common.Files

Public Class UpdatesFilePlacer
	'When an update is provided, the installer places the VSTO file to the latest created folder in the Application Files folder.
	Public Shared Function PlacePresentationProVSTOFiles() As Boolean
		Dim installDirectory = Globals.PresentationPro.BRASATECApp.InstallDirectory
		Dim di As New DirectoryInfo(Path.Combine(installDirectory, "Application Files"))
		Dim directories As DirectoryInfo() = di.GetDirectories()
		' Ordered by creation time, so the last entry is the newest folder; folder names are
		' never compared.
		Dim latestDirectory = directories.OrderBy(Function(dir) dir.CreationTime).Select(Function(dir) dir).LastOrDefault()
		Dim latestFile = Path.Combine(latestDirectory.FullName, SSIFileHelper.MelreNiaProVSTOFileName)
		If File.Exists(latestFile) Then
			' Overwrite is set, so any copy already in the install folder is replaced.
			File.Copy(latestFile, Path.Combine(installDirectory, SSIFileHelper.MelreNiaProVSTOFileName), True)
			Return True
		Else
			' False means the newest folder has no such file and nothing was copied.
			Return False
		End If
	End Function
End Class
