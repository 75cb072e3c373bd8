' Keeps the default look of one legend type, such as fill colors, outline, bevel, shadow, font and
' shape style. It persists that look under a per-type subkey of the current user's Default Legend
' Settings registry key, while a comma-separated LegendTypes value in the parent key lists the
' known type names. Constructing with a type name adds the name to that list, writes type-specific
' seed values only if the type's subkey does not yet exist, and then loads every field from the
' registry, so values already stored win over the seeds. Callers edit fields through the
' properties, persist them with SaveRegistryValues, and turn them into a ShapeStyles object with
' CreateLegendShapeStyleObj, which reloads from the registry first. The field _legendType is the
' state all of these share: it picks the subkey and decides which values apply.
Option Explicit On
Option Infer Off

Imports CyraVik.LanviZo

''' <summary>
''' Each field is saved as a registry value named after the field, underscore included. Text
''' alignment uses the name "_TextAlignment" in every read and write, and its capitalization does
''' not matter because registry value names are case-insensitive.
''' </summary>
Public Class LegendDefaultSettings

	Private _gradientFill As Boolean
    ''' <summary>
    ''' Colors are packed ARGB integers as produced by Color.ToArgb or ColorUtilities.RGBtoARGB.
    ''' CreateLegendShapeStyleObj converts each one back with ColorUtilities.ARGBToRGB before
    ''' handing it to ShapeStyles.
    ''' </summary>
    Private _mainShapeARGB, _leftShapeARGB, _rightShapeARGB As Integer
    ''' <summary>
    ''' Side-shape colors, center size and rotations are used only for types whose lowercased name
    ''' is not exactly "timeline" or "milestone", so "milestone complete" and custom types do carry
    ''' them.
    ''' </summary>
    Private _centerShapeRelativeSize As Double
    Private _leftShapeRotation, _rightShapeRotation As Integer
	Private _includeOutline As Boolean
	Private _outlineColorARGB As Integer
    Private _outlineWidth As Double
	Private _topBevel, _shadow As Boolean
	''' <summary>
	''' The TextAlignment setter maps input to one of five capitalized words, but
	''' GetRegistryKeyValues assigns the stored string directly, so a value read from the registry
	''' is not normalized.
	''' </summary>
	Private _textAlignment As String
	Private _fontColorARGB As Integer
    Private _fontSize As Double
	Private _fontBold, _fontItalic, _fontUnderline As Boolean
	''' <summary>
	''' Names the registry subkey that every read and write uses and selects the seed values. It
	''' must be set, by the one-argument constructor or the LegendType property, before any registry
	''' method runs, because those methods call ToLower on it. Set it before LegendShapeStyle, whose
	''' setter checks it.
	''' </summary>
	Private _legendType As String
	''' <summary>
	''' Through the setter, which shape names are accepted depends on _legendType;
	''' GetRegistryKeyValues bypasses the setter and takes the stored text as it is.
	''' </summary>
	Private _legendShapeStyle As String

	''' <summary>
	''' Returns the seven built-in types first in fixed order, then each stored type not already
	''' present, compared case-insensitively. For example, stored "Task,Phase,phase" gives eight
	''' entries with "Phase" at index 7. When no LegendTypes value exists, only the built-ins are
	''' returned; an empty stored entry, as in ",Phase", is skipped.
	''' </summary>
	Public Shared ReadOnly Property LegendTypesArray As String()
		Get
			' Next free index. The seven built-ins fill slots 0 to 6, so the first added custom
			' type lands at 7 and counter then becomes 8.
			Dim counter As Integer = 7
            Dim ExtendTypesArray() As String
            ExtendTypesArray = New String(6) {}
            ' Read on every access, so the list reflects the registry at that moment. Entries are
            ' not trimmed: " Phase" and "Phase" count as different names here, although
            ' AddLegendTypeToRegistry trims when it checks for an existing name.
            Dim legendTypes() As String = Split(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings", "LegendTypes", "Task,Summary,Milestone,Timeline,Task Complete,Summary Complete,Milestone Complete"), ",")

			ExtendTypesArray(0) = "Task"
			ExtendTypesArray(1) = "Summary"
			ExtendTypesArray(2) = "Milestone"
			ExtendTypesArray(3) = "Timeline"
			ExtendTypesArray(4) = "Task Complete"
			ExtendTypesArray(5) = "Summary Complete"
			ExtendTypesArray(6) = "Milestone Complete"

			For i As Integer = 0 To UBound(legendTypes)
                'if the element is not empty and the custom array does not already have it then add it...
                If legendTypes(i) <> "" AndAlso Not ExtendTypesArray.Contains(legendTypes(i), StringComparer.CurrentCultureIgnoreCase) Then
                    ' ReDim Preserve grows the array to counter+1 slots and keeps the earlier
                    ' entries, so the array always ends exactly at the last added name.
                    ReDim Preserve ExtendTypesArray(counter)
                    ExtendTypesArray(counter) = legendTypes(i)
                    counter += 1
                End If
            Next

			Return ExtendTypesArray
		End Get
	End Property

	Public Property GradientFill As Boolean
		Get
			Return _gradientFill
		End Get
		Set(value As Boolean)
			_gradientFill = value
		End Set
	End Property

	Public Property MainShapeARGB As Integer
		Get
			Return _mainShapeARGB
		End Get
		Set(value As Integer)
			_mainShapeARGB = value
		End Set
	End Property

	Public Property LeftShapeARGB As Integer
		Get
			Return _leftShapeARGB
		End Get
		Set(value As Integer)
			_leftShapeARGB = value
		End Set
	End Property

	Public Property RightShapeARGB As Integer
		Get
			Return _rightShapeARGB
		End Get
		Set(value As Integer)
			_rightShapeARGB = value
		End Set
	End Property

	Public Property CenterShapeRelativeSize As Double
		Get
			Return _centerShapeRelativeSize
		End Get
		Set(value As Double)
			_centerShapeRelativeSize = value
		End Set
	End Property

	Public Property LeftShapeRotation As Integer
		Get
			Return _leftShapeRotation
		End Get
		Set(value As Integer)
			_leftShapeRotation = value
		End Set
	End Property

	Public Property RightShapeRotation As Integer
		Get
			Return _rightShapeRotation
		End Get
		Set(value As Integer)
			_rightShapeRotation = value
		End Set
	End Property

	Public Property IncludeOutline As Boolean
		Get
			Return _includeOutline
		End Get
		Set(value As Boolean)
			_includeOutline = value
		End Set
	End Property

	Public Property OutlineColorARGB As Integer
		Get
			Return _outlineColorARGB
		End Get
		Set(value As Integer)
			_outlineColorARGB = value
		End Set
	End Property

	Public Property OutlineWidth As Double
		Get
			Return _outlineWidth
		End Get
		Set(value As Double)
			_outlineWidth = value
		End Set
	End Property

	Public Property TopBevel As Boolean
		Get
			Return _topBevel
		End Get
		Set(value As Boolean)
			_topBevel = value
		End Set
	End Property

	Public Property shadow As Boolean
		Get
			Return _shadow
		End Get
		Set(value As Boolean)
			_shadow = value
		End Set
	End Property

    Public Property TextAlignment As String
        Get
            Return _textAlignment
        End Get
        Set(value As String)
            ' Case-insensitive and tolerant of surrounding spaces: " LEFT " becomes "Left", and
            ' anything unrecognized, such as "justify" or "", becomes "Center". The value must not
            ' be Nothing, since ToLower is called on it.
            Select Case Trim(value.ToLower)
                Case "center"
                    _textAlignment = "Center"
                Case "left"
                    _textAlignment = "Left"
                Case "right"
                    _textAlignment = "Right"
                Case "top"
                    _textAlignment = "Top"
                Case "bottom"
                    _textAlignment = "Bottom"
                Case Else
                    _textAlignment = "Center"
            End Select
        End Set
    End Property

	Public Property FontColorARGB As Integer
		Get
			Return _fontColorARGB
		End Get
		Set(value As Integer)
			_fontColorARGB = value
		End Set
	End Property

    Public Property FontSize As Double
        Get
            Return _fontSize
        End Get
        Set(value As Double)
            _fontSize = value
        End Set
    End Property

	Public Property FontBold As Boolean
		Get
			Return _fontBold
		End Get
		Set(value As Boolean)
			_fontBold = value
		End Set
	End Property

	Public Property FontItalic As Boolean
		Get
			Return _fontItalic
		End Get
		Set(value As Boolean)
			_fontItalic = value
		End Set
	End Property

	Public Property FontUnderline As Boolean
		Get
			Return _fontUnderline
		End Get
		Set(value As Boolean)
			_fontUnderline = value
		End Set
	End Property

	Public Property LegendType As String
		Get
			Return _legendType
		End Get
		Set(value As String)
			_legendType = value
		End Set
	End Property

	Public Property LegendShapeStyle As String
		Get
			Return _legendShapeStyle
		End Get
		Set(value As String)
			' The outer match on _legendType is exact and case-sensitive, unlike
			' SetupRegistryKeys, which lowercases. A type held as "task" therefore falls to Case
			' Else and accepts both bar styles and single-shape styles. The style value is
			' compared in lower case but stored as given, so "RECTANGLE" stays in upper case.
			Select Case _legendType
                Case "Task", "Task Complete", "Summary", "Summary Complete", "Timeline"
                    Select Case _legendType
                        Case "Task", "Task Complete", "Summary", "Summary Complete"
                            ' Task and summary types keep only bar-style names; a single-shape
                            ' name such as "diamond" falls back to "Rectangle".
                            Select Case value.ToLower
                                Case "rectangle", "rounded rectangle", "circles w/bar", "diamonds w/bar", "up triangles w/bar", "down triangles w/bar", "up arrows w/bar", "down arrows w/bar", "stars w/bar"
                                    _legendShapeStyle = value
                                Case Else
                                    _legendShapeStyle = "Rectangle"
                            End Select
                        ' Timeline ignores the value completely, so any input yields "Rectangle",
                        ' and ToLower is never called on the value.
                        Case "Timeline"
                            _legendShapeStyle = "Rectangle"
                    End Select
                Case "Milestone", "Milestone Complete"
                    ' Milestones accept only single-shape names; for example "rectangle" becomes
                    ' "Diamond".
                    Select Case value.ToLower
                        Case "diamond", "star", "up triangle", "down triangle", "circle/oval", "up arrow", "down arrow"
                            _legendShapeStyle = value
                        Case Else
                            _legendShapeStyle = "Diamond"
                    End Select
                Case Else
                    ' Custom types accept every name that the other branches accept, and anything
                    ' else becomes "Rectangle".
                    Select Case value.ToLower
                        Case "rectangle", "rounded rectangle", "circles w/bar", "diamonds w/bar", "up triangles w/bar", "down triangles w/bar", "up arrows w/bar", "down arrows w/bar", "stars w/bar", "diamond", "star", "up triangle", "down triangle", "circle/oval", "up arrow", "down arrow"
                            _legendShapeStyle = value
                        Case Else
                            _legendShapeStyle = "Rectangle"
                    End Select
            End Select
		End Set
	End Property

#Region "constructor"
    ''' <summary>
    ''' The order matters. AddLegendTypeToRegistry creates the parent key and lists the type.
    ''' SetupRegistryKeys fills in-memory seeds and writes them only for a new subkey.
    ''' GetRegistryKeyValues then overwrites the fields from the subkey, which exists by that point.
    ''' For a type already stored, the seeds are discarded and the stored values are used.
    ''' </summary>
    Public Sub New(ByVal LegendType As String)
        _legendType = LegendType
        AddLegendTypeToRegistry(LegendType)
        SetupRegistryKeys()
        GetRegistryKeyValues()
    End Sub

    ''' <summary>
    ''' Leaves every field at its default (zero, False or Nothing) and does not touch the registry;
    ''' LegendType must be set before any registry method is called.
    ''' </summary>
    Public Sub New()

    End Sub
#End Region

#Region "functions"
    ''' <summary>
    ''' Seeds are picked by the lowercased type name. Milestone types get Right alignment and
    ''' Diamond, other types get Center, and custom names get a white fill with a black outline. The
    ''' seeds reach the registry only when the type's subkey is absent. An existing subkey is left
    ''' unchanged even if some values are missing, and GetRegistryKeyValues then fills those gaps
    ''' with its own fallbacks.
    ''' </summary>
    Private Sub SetupRegistryKeys()

		_textAlignment = "Center"

        Select Case _legendType.ToLower
            Case "timeline"
                _mainShapeARGB = ColorUtilities.RGBtoARGB(RGB(118, 154, 188))
                _outlineColorARGB = ColorUtilities.RGBtoARGB(RGB(89, 89, 89))
                _fontBold = True
                _fontItalic = False
                _legendShapeStyle = "Rectangle"
            Case "task"
                _mainShapeARGB = ColorUtilities.RGBtoARGB(RGB(91, 155, 213))
                _outlineColorARGB = ColorUtilities.RGBtoARGB(RGB(46, 117, 181))
                _fontBold = False
                _fontItalic = False
                _legendShapeStyle = "Rectangle"
            Case "summary"
                _mainShapeARGB = ColorUtilities.RGBtoARGB(RGB(213, 149, 91))
                _outlineColorARGB = ColorUtilities.RGBtoARGB(RGB(181, 110, 46))
                _fontBold = True
                _fontItalic = False
                _legendShapeStyle = "Rectangle"
            Case "milestone"
                _mainShapeARGB = ColorUtilities.RGBtoARGB(RGB(217, 217, 217))
                _outlineColorARGB = Color.Black.ToArgb
                _fontBold = True
                _fontItalic = True
                _textAlignment = "Right"
                _legendShapeStyle = "Diamond"
            Case "task complete"
                _mainShapeARGB = ColorUtilities.RGBtoARGB(RGB(208, 206, 206))
                _outlineColorARGB = Color.DarkGray.ToArgb
                _fontBold = False
                _fontItalic = False
                _legendShapeStyle = "Rectangle"
            Case "summary complete"
                _mainShapeARGB = ColorUtilities.RGBtoARGB(RGB(151, 151, 151))
                _outlineColorARGB = Color.Black.ToArgb
                _fontBold = True
                _fontItalic = False
                _legendShapeStyle = "Rectangle"
            Case "milestone complete"
                _mainShapeARGB = Color.Black.ToArgb
                _outlineColorARGB = Color.Black.ToArgb
                _fontBold = True
                _fontItalic = True
                _textAlignment = "Right"
                _legendShapeStyle = "Diamond"
            Case Else
                _mainShapeARGB = ColorUtilities.RGBtoARGB(RGB(255, 255, 255))
                _outlineColorARGB = ColorUtilities.RGBtoARGB(RGB(0, 0, 0))
                _fontBold = False
                _fontItalic = False
                _legendShapeStyle = "Rectangle"
        End Select

		' Opened read-only purely to test whether the subkey exists. It is closed at once, and
		' only the Nothing test below is used afterward.
		Dim typeKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType)
		If typeKey IsNot Nothing Then typeKey.Close()
		If typeKey Is Nothing Then
			' CreateSubKey makes the subkey, and the SetValue calls that follow address it by full
			' path. Integers are stored as DWORD values and strings as text, while Boolean and
			' Double values are stored as text produced by ToString, which CBool and CDbl parse
			' back in GetRegistryKeyValues.
			My.Computer.Registry.CurrentUser.CreateSubKey("Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType).Close()

			My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_gradientFill", False)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_mainShapeARGB", _mainShapeARGB)

            ' Uses the same exact lowercase test as GetRegistryKeyValues and SaveRegistryValues,
            ' so all three agree on which types carry side shapes.
            If _legendType.ToLower <> "timeline" And _legendType.ToLower <> "milestone" Then
                ' Side colors, center size and rotations are seeded the same for every type that
                ' gets them, unlike the main and outline colors chosen above.
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_leftShapeARGB", ColorUtilities.RGBtoARGB(RGB(208, 206, 206)))
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_rightShapeARGB", ColorUtilities.RGBtoARGB(RGB(208, 206, 206)))
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_centerShapeRelativeSize", 1.0)
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_leftShapeRotation", 0)
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_rightShapeRotation", 0)
            End If

			' Outline, width, bevel, shadow, font color, font size and underline are seeded the
			' same for every type; only main and outline colors, bold, italic, alignment and shape
			' style come from the type-specific seeds.
			My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_includeOutline", True)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_outlineColorARGB", _outlineColorARGB)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_outlineWidth", 0.5)

			My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_topBevel", False)
			My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_shadow", False)
			My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_TextAlignment", _textAlignment)
			My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_fontColorARGB", Color.Black.ToArgb)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_fontSize", 12.0)

			My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_fontBold", _fontBold)
			My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_fontItalic", _fontItalic)
			My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_fontUnderline", False)
			My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_fontUnderline", False)

			My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_legendShapeStyle", _legendShapeStyle)
		End If
		
	End Sub

	''' <summary>
	''' Loads every field from the type's subkey. A missing value takes the fallback passed to
	''' GetValue, but if the subkey itself is missing, GetValue returns Nothing and the conversions
	''' give 0, False or Nothing. This is why the constructor runs SetupRegistryKeys first.
	''' </summary>
	Public Sub GetRegistryKeyValues()

        Dim legendShapeStyleValue As String

        'Timeline and Milestone Legend Types need a shape style that matches how they are created...
        Select Case _legendType.ToLower
            ' For example, "milestone complete" falls back to "Diamond" and a custom name to
            ' "Rectangle"; this only matters when the subkey lacks a _legendShapeStyle value.
            Case "timeline", "task", "summary", "task complete", "summary complete"
                legendShapeStyleValue = "Rectangle"
            Case "milestone", "milestone complete"
                legendShapeStyleValue = "Diamond"
            Case Else
                legendShapeStyleValue = "Rectangle"
        End Select

        _gradientFill = CBool(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_gradientFill", False))
        ' These fallbacks differ from the seeds in SetupRegistryKeys, for instance a different
        ' blue for the main color and False for bold. A subkey missing only some values reads
        ' those values as these fallbacks, not as the type's seeds.
        _mainShapeARGB = CInt(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_mainShapeARGB", ColorUtilities.RGBtoARGB(RGB(46, 117, 182))))
        ' For "timeline" and "milestone", the side colors and rotations are not read. They keep
        ' whatever the instance held, which is zero on a new instance, and the center size is
        ' forced to 1.0 in the Else branch.
        If _legendType.ToLower <> "timeline" And _legendType.ToLower <> "milestone" Then
            _leftShapeARGB = CInt(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_leftShapeARGB", ColorUtilities.RGBtoARGB(RGB(208, 206, 206))))
            _rightShapeARGB = CInt(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_rightShapeARGB", ColorUtilities.RGBtoARGB(RGB(208, 206, 206))))
            _centerShapeRelativeSize = CDbl(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_centerShapeRelativeSize", 1.0))
            _leftShapeRotation = CInt(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_leftShapeRotation", 0))
            _rightShapeRotation = CInt(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_rightShapeRotation", 0))
        Else
            _centerShapeRelativeSize = 1.0
        End If

        _includeOutline = CBool(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_includeOutline", True))
        _outlineColorARGB = CInt(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_outlineColorARGB", Color.Black.ToArgb))
        _outlineWidth = CDbl(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_outlineWidth", 0.5))

        _topBevel = CBool(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_topBevel", False))
        _shadow = CBool(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_shadow", False))
        ' Assigned to the field directly, bypassing the TextAlignment setter, so a stored "left"
        ' stays in lower case.
        _textAlignment = CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_TextAlignment", "Center"))
        _fontColorARGB = CInt(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_fontColorARGB", Color.Black.ToArgb))
        _fontSize = CDbl(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_fontSize", 12.0))

        _fontBold = CBool(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_fontBold", False))
        _fontItalic = CBool(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_fontItalic", False))
        _fontUnderline = CBool(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_fontUnderline", False))

        ' The fallback computed above applies only when the value is missing; a stored style is
        ' taken as it is, without the checks in the LegendShapeStyle setter.
        _legendShapeStyle = CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_legendShapeStyle", legendShapeStyleValue))

	End Sub

	''' <summary>
	''' Writes every field back to the type's subkey, and Registry.SetValue creates the subkey if
	''' needed. It does not touch the LegendTypes list, and for "timeline" and "milestone" it leaves
	''' any stored side-shape values as they were. Call it before CreateLegendShapeStyleObj if
	''' property edits should show there, because that function reloads from the registry.
	''' </summary>
	Public Sub SaveRegistryValues()

		My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_gradientFill", _gradientFill)
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_mainShapeARGB", _mainShapeARGB)

        If _legendType.ToLower <> "timeline" And _legendType.ToLower <> "milestone" Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_leftShapeARGB", _leftShapeARGB)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_rightShapeARGB", _rightShapeARGB)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_centerShapeRelativeSize", _centerShapeRelativeSize)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_leftShapeRotation", _leftShapeRotation)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_rightShapeRotation", _rightShapeRotation)
        End If

        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_includeOutline", _includeOutline)
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_outlineColorARGB", _outlineColorARGB)
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_outlineWidth", _outlineWidth)

        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_topBevel", _topBevel)
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_shadow", _shadow)
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_TextAlignment", _textAlignment)
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_fontColorARGB", _fontColorARGB)
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_fontSize", _fontSize)

        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_fontBold", _fontBold)
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_fontItalic", _fontItalic)
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_fontUnderline", _fontUnderline)

        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings\" & _legendType, "_legendShapeStyle", _legendShapeStyle)

    End Sub

	''' <summary>
	''' Appends the name to LegendTypes unless it is already present, comparing after lowercasing
	''' and trimming. For example, with no LegendTypes value, adding "Phase" writes the seven
	''' built-ins followed by ",Phase", and adding " task " afterward writes nothing. The name is
	''' appended untrimmed, and a stored empty list would give ",Phase".
	''' </summary>
	Public Sub AddLegendTypeToRegistry(ByVal LegendType As String)
		Dim i As Integer
		Dim s() As String
		Dim TypeFound As Boolean = False

		' Makes sure the parent key exists before LegendTypes is read: with no key, GetValue returns
		' Nothing instead of the built-in list.
		My.Computer.Registry.CurrentUser.CreateSubKey("Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings").Close()

		Dim legendTypes As String = CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings", "LegendTypes", "Task,Summary,Milestone,Timeline,Task Complete,Summary Complete,Milestone Complete"))
		s = Split(legendTypes, ",")

		For i = 0 To UBound(s)
			' The loop does not stop at a match; TypeFound simply stays True.
			If Trim(s(i).ToLower) = Trim(LegendType.ToLower) Then TypeFound = True
		Next i

		If Not TypeFound Then
			My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings", "LegendTypes", legendTypes & "," & LegendType)
		End If

	End Sub

	''' <summary>
	''' Removes this instance's type from LegendTypes only; the type's own subkey and its values are
	''' left in place.
	''' </summary>
	Public Sub RemoveLegendTypeFromRegistry()
		Dim i As Integer
		Dim s() As String
		Dim newRegValue As String = ""

		' Unlike AddLegendTypeToRegistry, entries here are compared without trimming, so " Phase"
		' is not removed for type "Phase".
		Dim legendTypes As String = CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings", "LegendTypes", "Task,Summary,Milestone,Timeline,Task Complete,Summary Complete,Milestone Complete"))
		s = Split(legendTypes, ",")

		For i = 0 To UBound(s)
			' For a custom type, every entry except one matching its name case-insensitively is
			' kept, each followed by a comma. For a built-in type every entry is kept.
			If s(i).ToLower <> _legendType.ToLower Or _legendType.ToLower = "task" Or _legendType.ToLower = "summary" Or _legendType.ToLower = "milestone" Or _legendType.ToLower = "milestone complete" Or _legendType.ToLower = "task complete" Or _legendType.ToLower = "summary complete" Or _legendType.ToLower = "timeline" Then
				newRegValue = newRegValue & s(i) & ","
			End If
		Next i

		' Drops the trailing comma left by the loop. For example, "Task,Summary,Phase" with type
		' "Phase" builds "Task,Summary," and stores "Task,Summary".
		newRegValue = Left(newRegValue, Len(newRegValue) - 1)

		My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings", "LegendTypes", newRegValue)

	End Sub

	''' <summary>
	''' Reloads the fields from the registry first, so unsaved property changes are discarded.
	''' LegendShape is passed as the first argument in place of the stored shape style. Colors go in
	''' as RGB in the order left, main and right, then outline and font. The center size and
	''' rotations are set after construction through the object initializer.
	''' </summary>
	Public Function CreateLegendShapeStyleObj(ByVal LegendShape As String) As ShapeStyles

		Call GetRegistryKeyValues()

        Dim myShapeStyle As New ShapeStyles(LegendShape, _gradientFill, ColorUtilities.ARGBToRGB(_leftShapeARGB), ColorUtilities.ARGBToRGB(_mainShapeARGB),
                                    ColorUtilities.ARGBToRGB(_rightShapeARGB), _includeOutline, ColorUtilities.ARGBToRGB(_outlineColorARGB),
                                    _outlineWidth, _topBevel, _shadow, ColorUtilities.ARGBToRGB(_fontColorARGB), _fontSize, _textAlignment,
                                    _fontBold, _fontItalic, _fontUnderline) With {
                                        .CenterShapeRelativeSize = _centerShapeRelativeSize,
                                        .LeftShapeRotation = _leftShapeRotation,
                                        .RightShapeRotation = _rightShapeRotation}

        Return myShapeStyle

	End Function
#End Region
End Class
