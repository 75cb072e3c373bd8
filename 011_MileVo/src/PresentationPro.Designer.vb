'The VSTO start the folder lacks (ThisAddIn.Designer part): the add-in's ribbons and the Globals the code reads.
Partial Public NotInheritable Class PresentationPro

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Protected Overrides Function CreateRibbonObjects() As Global.Microsoft.Office.Tools.Ribbon.IRibbonExtension()
        Return New Global.Microsoft.Office.Tools.Ribbon.IRibbonExtension() {New PresentationProRibbon()}
    End Function

End Class

<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
Friend NotInheritable Partial Class Globals

    Private Shared _PresentationPro As PresentationPro
    Private Shared _factory As Global.Microsoft.Office.Tools.Factory
    Private Shared _ThisRibbonCollection As ThisRibbonCollection

    Private Sub New()
        MyBase.New()
    End Sub

    Friend Shared Property PresentationPro() As PresentationPro
        Get
            Return _PresentationPro
        End Get
        Set(ByVal value As PresentationPro)
            If (_PresentationPro Is Nothing) Then
                _PresentationPro = value
            Else
                Throw New System.NotSupportedException()
            End If
        End Set
    End Property

    Friend Shared Property Factory() As Global.Microsoft.Office.Tools.Factory
        Get
            Return _factory
        End Get
        Set(ByVal value As Global.Microsoft.Office.Tools.Factory)
            If (_factory Is Nothing) Then
                _factory = value
            Else
                Throw New System.NotSupportedException()
            End If
        End Set
    End Property

    Friend Shared ReadOnly Property Ribbons() As ThisRibbonCollection
        Get
            If (_ThisRibbonCollection Is Nothing) Then
                _ThisRibbonCollection = New ThisRibbonCollection(_factory.GetRibbonFactory())
            End If
            Return _ThisRibbonCollection
        End Get
    End Property

End Class
