Imports System.Reflection
Imports Xunit
Imports Microsoft.Office.Tools.Ribbon

''' <summary>Job 23: legend types (the ribbon's type and shape lists); legend defaults (what the WPF-hosted defaults dialog saves).</summary>
Public Class LegendTypesTests

    ''' <summary>
    ''' The ribbon's combo boxes are non-public properties, so they are read by reflection.
    ''' </summary>
    Private Shared Function Combo(ribbon As MileVo.PresentationProRibbon, name As String) As RibbonComboBox
        Return CType(GetType(MileVo.PresentationProRibbon).GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(ribbon), RibbonComboBox)
    End Function

    <Fact>
    Public Sub ListsACustomLegendTypeWithEveryShapeAndDrawsItsLegend()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        ' What the ribbon's "Add custom legend type..." entry does with the name typed into its prompt.
        AddIn.Pro.Defaults.AddNewLegendDefaults("Phase")
        Dim ribbon As New MileVo.PresentationProRibbon()
        ribbon.PopulateLegendTypes()
        Dim types = Combo(ribbon, "cboLegendType"), shapes = Combo(ribbon, "cboLegendShape")
        ' Skip(6) passes the first six built-in types. The custom type comes after the seventh
        ' built-in, and the entry that adds a type stays last.
        Assert.Equal({"Milestone Complete", "Phase", "Add custom legend type..."}, types.Items.Skip(6).Select(Function(i) i.Label).ToArray())

        types.ChangeText("Milestone")
        ' Milestone offers 7 shapes with Diamond preselected; the custom type offers 16 shapes
        ' with Rectangle.
        Assert.Equal(7, shapes.Items.Count)
        Assert.Equal("Diamond", shapes.Text)
        types.ChangeText("Phase")
        Assert.Equal(16, shapes.Items.Count)
        Assert.Equal("Rectangle", shapes.Text)

        MileVo.Legend.AddLegend("Phase", "Rounded Rectangle", Nothing)
        Dim legend = AddIn.LegendOf(slide, "Phase")
        Assert.Equal(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRoundedRectangle, legend.AutoShapeType)
        ' The custom type's defaults give its legend a white fill.
        Assert.Equal(RGB(255, 255, 255), legend.Fill.ForeColor.RGB)
    End Sub

    <Fact>
    Public Sub CancellingTheCustomLegendNameListsOnlyTheTaskShapes()
        AddIn.Start()
        Dim ribbon As New MileVo.PresentationProRibbon()
        ribbon.PopulateLegendTypes()
        Dim types = Combo(ribbon, "cboLegendType"), shapes = Combo(ribbon, "cboLegendShape")
        ' The prompt for the name is cancelled instead of closed with OK.
        Modals.Answering(Sub() types.ChangeText("Add custom legend type..."), Sub(prompt) prompt.DialogResult = System.Windows.Forms.DialogResult.Cancel)

        ' After a cancel the type falls back to Task, whose 9 shapes do not include Diamond.
        Assert.Equal("Task", types.Text)
        Assert.Equal(9, shapes.Items.Count)
        Assert.DoesNotContain("Diamond", shapes.Items.Select(Function(i) i.Label))
    End Sub

    <Fact>
    Public Sub RemovingABuiltInTypeLeavesTheListOfTypesAsItWas()
        AddIn.Start()
        Dim key = "HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings"
        Dim before = Microsoft.Win32.Registry.GetValue(key, "LegendTypes", Nothing)
        ' Removing a built-in type must leave the stored list untouched.
        AddIn.Pro.Defaults("Task").RemoveLegendTypeFromRegistry()
        Assert.Equal(before, Microsoft.Win32.Registry.GetValue(key, "LegendTypes", Nothing))
    End Sub

    <Fact>
    Public Sub ListsNoBlankTypeForAnEmptyEntryInTheStoredList()
        AddIn.Start()
        Dim key = "HKEY_CURRENT_USER\Software\BRASATEC Tools\Presentation Professional\Default Settings\Default Legend Settings"
        ' The list as a first run stored it before the settings key was made ahead of the read.
        Microsoft.Win32.Registry.SetValue(key, "LegendTypes", ",Phase")
        ' The empty entry before the comma is skipped, so the seven built-ins come first and then
        ' Phase.
        Assert.Equal({"Task", "Summary", "Milestone", "Timeline", "Task Complete", "Summary Complete", "Milestone Complete", "Phase"}, MileVo.LegendDefaultSettings.LegendTypesArray)
        ' An empty stored list still yields the seven built-in types.
        Microsoft.Win32.Registry.SetValue(key, "LegendTypes", "")
        Assert.Equal(7, MileVo.LegendDefaultSettings.LegendTypesArray.Length)
    End Sub

    <Fact>
    Public Sub DrawsANewLegendWithTheSavedDefaultsOfItsType()
        Dim slide = AddIn.Start() : AddIn.Import(slide)
        ' The dialog's controls write to the type's defaults; Accept saves every type.
        With AddIn.Pro.Defaults("Summary Complete")
            .MainShapeARGB = MileVo.ColorUtilities.RGBtoARGB(RGB(0, 128, 0))
            .FontItalic = True
            ' Saving comes before the font size change, so the size of 20 stays unsaved.
            .SaveRegistryValues()
            .FontSize = 20
        End With
        ' The legend is drawn from the saved defaults, not from the object's current fields.
        MileVo.Legend.AddLegend("Summary Complete", "Rectangle", Nothing)

        Dim legend = AddIn.LegendOf(slide, "Summary Complete")
        Assert.Equal(RGB(0, 128, 0), legend.Fill.ForeColor.RGB)
        Assert.Equal(Microsoft.Office.Core.MsoTriState.msoTrue, legend.TextFrame.TextRange.Font.Italic)
        ' A change not saved is not drawn.
        Assert.Equal(12, legend.TextFrame.TextRange.Font.Size)
    End Sub

End Class
