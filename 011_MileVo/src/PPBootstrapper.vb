' Prism bootstrapper that, after base initialization, resolves an IAldeTix application from the
' container, stamps it with a fixed version and release date, then hands it to the base class.
Imports Prism.Ioc
Imports Prism.Modularity
Imports CyraVik.Common
Imports CyraVik.Common.Application

Public Class PPBootstrapper
    Inherits BRASATECBoostrapper

    Protected Overrides Sub OnInitialized()
        MyBase.OnInitialized()

        Dim version As String = "4.7.26"
        Const buildDate As String = "11-05-2026"

        ' The fixed MM-dd-yyyy pattern with en-US culture keeps parsing independent of the
        ' machine's regional settings; a string that does not match it throws a FormatException.
        Dim releaseDate As DateTime = DateTime.ParseExact(buildDate, "MM-dd-yyyy", New System.Globalization.CultureInfo("en-US"))
        Dim _BRASATECApp As IAldeTix = Container.Resolve(Of IAldeTix)()
        ' The application is initialized before it is stored on the base class, so BRASATECApp is
        ' never exposed half-initialized.
        _BRASATECApp.Initialize(AldeTixName.SSI_Presentation_Pro, releaseDate, version, Nothing)
        MyBase.BRASATECApp = _BRASATECApp
    End Sub


    Protected Overrides Sub ConfigureModuleCatalog(moduleCatalog As IModuleCatalog)
        MyBase.ConfigureModuleCatalog(moduleCatalog)
    End Sub

    Protected Overrides Sub RegisterTypes(containerRegistry As Prism.Ioc.IContainerRegistry)
        MyBase.RegisterTypes(containerRegistry)
    End Sub

End Class
