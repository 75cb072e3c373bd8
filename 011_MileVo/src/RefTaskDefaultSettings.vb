''' <summary>
''' Holds reference-task defaults for one TaskReferenceType, stored under a registry subkey per
''' type. SetupRefDefaultRegistryKeys(30) gives a relative size default of 30 and, because this path
''' contains "Task", a Rectangle shape default. SaveSettingsToRegistry writes the four in-memory
''' values back.
''' </summary>
Public Class RefTaskDefaultSettings
	Inherits RefShapeDefaultSettings
	Public ReadOnly Property DefaultShapeStyles() As ShapeStyles
		Get
         Return GetDefaultRefShapeStyles("Task")
      End Get
	End Property

	Public Sub New(ByVal RefType As TaskReferenceType)
		MyBase.New()
		Me.ReferenceType = RefType
      RegistryPath = ("Software\CyraVik\Presentation Professional\Default Settings\Default Ref Task Settings\" + RefType.ToString)
      SetupRefDefaultRegistryKeys(30)
   End Sub
   Public Sub SaveSettingsToRegistry()
	   SaveRegistryKeyValue("FillColorARGB", Me.FillColorARGB)
	   SaveRegistryKeyValue("RelativeSize", Me.RelativeSize)
      SaveRegistryKeyValue("ShapeStyle", Me.ShapeStyle)
	   SaveRegistryKeyValue("TextAlignment", Me.TextAlignment)
   End Sub

End Class
