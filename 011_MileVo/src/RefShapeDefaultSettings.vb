''' <summary>
''' Base class for reference task and milestone defaults, holding fill color, relative size, text
''' alignment and shape style in memory for one TaskReferenceType. SetupRefDefaultRegistryKeys must
''' run after the subclass sets ReferenceType and RegistryPath. It creates a fill color default
''' chosen by reference type, where any other type leaves FillColorARGB at 0, then loads each value
''' with a fallback. Shape style defaults to Rectangle when the path contains "Task" and to Diamond
''' otherwise. GetDefaultRefShapeStyles reads the matching task or milestone defaults from the
''' add-in's shared Defaults, not from this instance, and merges them with that type's legend
''' settings at font size 8.
''' </summary>
Public MustInherit Class RefShapeDefaultSettings
	Inherits DefaultSettings

#Region " Properties "

	Private _refType As TaskReferenceType
	Public Property ReferenceType() As TaskReferenceType
		Get
			Return _refType
		End Get
		Set(ByVal Value As TaskReferenceType)
			_refType = Value
		End Set
	End Property
   Private _fillColorARGB As Integer
   Public Property FillColorARGB() As Integer
      Get
         Return _fillColorARGB
      End Get
      Set(ByVal value As Integer)
         _fillColorARGB = value
      End Set
   End Property
   Private _relativeSize As Integer
   Public Property RelativeSize() As Integer
      Get
         Return _relativeSize
      End Get
      Set(ByVal value As Integer)
         _relativeSize = value
      End Set
   End Property
   Private _textAlignment As Object
   Public Property TextAlignment() As String
      Get
         Return _textAlignment
      End Get
      Set(ByVal value As String)
         _textAlignment = value
      End Set
   End Property
   Private _shapeStyle As String
   Public Property ShapeStyle() As String
      Get
         Return _shapeStyle
      End Get
      Set(ByVal value As String)
         _shapeStyle = value
      End Set
   End Property

#End Region ' " Properties "

#Region " Construction "

#End Region ' " Construction "

#Region "Methods"
   Protected Sub SetupRefDefaultRegistryKeys(ByVal relSize As Integer)
      Select Case _refType
         Case TaskReferenceType.Baseline
            SetupDefaultRegistryKey("FillColorARGB", System.Drawing.Color.LightGray.ToArgb)
            FillColorARGB = GetRegistryKeyValue("FillColorARGB", System.Drawing.Color.Yellow.ToArgb)
         Case TaskReferenceType.Deadline
            SetupDefaultRegistryKey("FillColorARGB", System.Drawing.Color.LightGreen.ToArgb)
            FillColorARGB = GetRegistryKeyValue("FillColorARGB", System.Drawing.Color.LightGreen.ToArgb)
         Case TaskReferenceType.Other
            SetupDefaultRegistryKey("FillColorARGB", System.Drawing.Color.Yellow.ToArgb)
            FillColorARGB = GetRegistryKeyValue("FillColorARGB", System.Drawing.Color.Yellow.ToArgb)
      End Select
      SetupDefaultRegistryKey("RelativeSize", relSize)
      RelativeSize = GetRegistryKeyValue("RelativeSize", relSize)
      SetupDefaultRegistryKey("TextAlignment", "Auto")
      TextAlignment = GetRegistryKeyValue("TextAlignment", "Auto")
      If RegistryPath.Contains("Task") Then
         SetupDefaultRegistryKey("ShapeStyle", "Rectangle")
         ShapeStyle = GetRegistryKeyValue("ShapeStyle", "Rectangle")
      Else
         SetupDefaultRegistryKey("ShapeStyle", "Diamond")
         ShapeStyle = GetRegistryKeyValue("ShapeStyle", "Diamond")
      End If
   End Sub
   Protected Function GetDefaultRefShapeStyles(ByVal type As String) As ShapeStyles
      Dim shpStyle As String = "Rectangle"
      Dim FillColor As Integer
      Dim relSize As Integer
      Dim fontSize As Double
      Dim textAlign As String = "Auto"
      Select Case type
         Case "Task"
            Dim refTaskSettings = Globals.PresentationPro.Defaults.ReferenceTaskDefaults(_refType)
            shpStyle = refTaskSettings.ShapeStyle
            FillColor = refTaskSettings.FillColorARGB
            relSize = refTaskSettings.RelativeSize
            textAlign = refTaskSettings.TextAlignment
         Case "Milestone"
            Dim refmilestoneSettings = Globals.PresentationPro.Defaults.ReferenceMilestoneDefaults(_refType)
            shpStyle = refmilestoneSettings.ShapeStyle
            FillColor = refmilestoneSettings.FillColorARGB
            relSize = refmilestoneSettings.RelativeSize
            textAlign = refmilestoneSettings.TextAlignment
      End Select
      Dim legendSettings As LegendDefaultSettings = Globals.PresentationPro.Defaults.LegendDefaults(type)
      fontSize = 8
      Dim styles As New ShapeStyles(shpStyle, legendSettings.GradientFill, 0, ColorUtilities.ARGBToRGB(FillColor), 0, legendSettings.IncludeOutline, 0, legendSettings.OutlineWidth, legendSettings.TopBevel, legendSettings.shadow, ColorUtilities.ARGBToRGB(legendSettings.FontColorARGB), fontSize, textAlign, legendSettings.FontBold, legendSettings.FontItalic, legendSettings.FontUnderline)
      If styles.FontSize < 1 Then
         styles.FontSize = Globals.PresentationPro.Defaults.LegendDefaults("Task").FontSize
      End If
      legendSettings = Nothing
      Return styles
   End Function

#End Region

End Class
