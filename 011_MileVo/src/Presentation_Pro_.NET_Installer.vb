' Supplies the installer dialog by passing AldeTixName.MileVoNET and the config-mode flag to
' InstallerService.
Imports CyraVik.Installer
Imports CyraVik.Common.Framework

Public Class Presentation_ProInstaller
    Inherits AldeTixInstaller


    Public Overrides Function ShowDialog(IsConfigMode As Boolean) As Boolean
        Return InstallerService.ShowDialog(AldeTixName.MileVoNET, IsConfigMode)
    End Function

End Class
