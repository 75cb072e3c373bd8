''' <summary>
''' Keeps progress bar defaults in the registry under a fixed path: fill color as an ARGB integer
''' (default black), position (default "Middle of the task") and text alignment (default "Auto").
''' Nothing is cached in memory. Each getter reads the registry on every access with the same
''' fallback, and each setter writes straight back. The constructor sets RegistryPath before
''' SetupDefaultRegistryKeys, so the default keys are created under that path.
''' </summary>
Public Class ProgressbarDefaultSettings
	Inherits DefaultSettings

#Region " Public Functions "

	Public Property ProgressBarFillColorARGB() As Integer
		Get
			Return GetRegistryKeyValue("ProgressBarFillColorARGB", System.Drawing.Color.Black.ToArgb)
		End Get
		Set(ByVal value As Integer)
			SaveRegistryKeyValue("ProgressBarFillColorARGB", value)
		End Set
	End Property
   Public Property Position() As String
      Get
         Return GetRegistryKeyValue("Position", "Middle of the task")
      End Get
      Set(ByVal value As String)
         SaveRegistryKeyValue("Position", value)
      End Set
   End Property
   Public Property TextAlignment() As String
      Get
         Return GetRegistryKeyValue("TextAlignment", "Auto")
      End Get
      Set(ByVal value As String)
         SaveRegistryKeyValue("TextAlignment", value)
      End Set
   End Property

#End Region ' " Public Functions "

#Region " Construction "

   Public Sub New()
      MyBase.New()
      RegistryPath = "Software\CyraVik\Presentation Professional\Default Settings\Default ProgressBar Settings"
      SetupDefaultRegistryKeys()
   End Sub
   Private Sub SetupDefaultRegistryKeys()
      SetupDefaultRegistryKey("ProgressBarFillColorARGB", System.Drawing.Color.Black.ToArgb)
      SetupDefaultRegistryKey("Position", "Middle of the task")
      SetupDefaultRegistryKey("TextAlignment", "Auto")
   End Sub

#End Region ' " Construction "


End Class
