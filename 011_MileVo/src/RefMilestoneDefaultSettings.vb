''' <summary>
''' Holds reference-milestone defaults for one TaskReferenceType, with each type stored under its
''' own registry subkey named by RefType.ToString. The constructor sets ReferenceType and
''' RegistryPath before calling SetupRefDefaultRegistryKeys(50), because the base method picks the
''' fill color from the type and, since this path contains no "Task", defaults the shape to Diamond.
''' It then loads AddConnectingLine, which defaults to True. Values stay in memory until
''' SaveSettingsToRegistry writes all five back.
''' </summary>
Public Class RefMilestoneDefaultSettings
	Inherits RefShapeDefaultSettings

#Region " Public Functions "


   Private _addConnectingLine As Boolean
   Public Property AddConnectingLine() As Boolean
      Get
         Return _addConnectingLine
      End Get
      Set(ByVal value As Boolean)
         _addConnectingLine = value
      End Set
   End Property
   Public ReadOnly Property DefaultShapeStyles() As ShapeStyles
      Get
         Return GetDefaultRefShapeStyles("Milestone")
      End Get
   End Property

   Public Sub New(ByVal RefType As TaskReferenceType)
		MyBase.New()
		Me.ReferenceType = RefType
      RegistryPath = ("Software\CyraVik\Presentation Professional\Default Settings\Default Reference Milestone Settings\" + RefType.ToString)
      SetupRefDefaultRegistryKeys(50)
      SetupDefaultRegistryKey("AddConnectingLine", True)
      AddConnectingLine = GetRegistryKeyValue("AddConnectingLine", True)
   End Sub
   Public Sub SaveSettingsToRegistry()
      SaveRegistryKeyValue("AddConnectingLine", Me.AddConnectingLine)
      SaveRegistryKeyValue("FillColorARGB", Me.FillColorARGB)
      SaveRegistryKeyValue("RelativeSize", Me.RelativeSize)
      SaveRegistryKeyValue("ShapeStyle", Me.ShapeStyle)
      SaveRegistryKeyValue("TextAlignment", Me.TextAlignment)
   End Sub

#End Region ' " Public Functions "

#Region " Construction "

#End Region ' " Construction "

End Class
