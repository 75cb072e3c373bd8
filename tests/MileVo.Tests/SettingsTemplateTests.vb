Imports System.IO
Imports Xunit

''' <summary>Job 25: save the settings as a template (after the name prompt), then choose it from the ribbon's list.</summary>
Public Class SettingsTemplateTests

    <Fact>
    Public Sub SavesTheSettingsAsATemplateAndLoadsThemBackWhenChosen()
        AddIn.Start()
        Dim file = Path.Combine(MileVo.SettingsTemplate.SettingsTemplatesPath, "Quarterly.json")
        ' Deleting any earlier file first means the Contains check below can only pass if this
        ' run's save made the file.
        IO.File.Delete(file)
        ' The current margin is kept so the Finally block can put it back, whichever assertion
        ' fails.
        Dim margin = AddIn.Pro.Defaults.TimelineDefaults.LeftMargin
        Try
            AddIn.Pro.Defaults.TimelineDefaults.LeftMargin = 1.75
            MileVo.SettingsTemplate.SerializeSettings("Quarterly.json")
            Assert.Contains(file, MileVo.SettingsTemplate.GetSettingsTemplates())

            ' The margin is reset before the load, so the final check shows the value came back
            ' from the template file and not from the earlier assignment.
            AddIn.Pro.Defaults.TimelineDefaults.LeftMargin = margin
            Assert.True(MileVo.SettingsTemplate.DeSerializeSettingsTemplate(file))
            Assert.Equal(1.75, AddIn.Pro.Defaults.TimelineDefaults.LeftMargin)
        Finally
            ' The settings live in the registry: leave them as found.
            AddIn.Pro.Defaults.TimelineDefaults.LeftMargin = margin
        End Try
    End Sub

    <Fact>
    Public Sub KeepsTheSettingsWhenATemplateFileIsNotValidJson()
        AddIn.Start()
        Dim file = Path.Combine(Path.GetTempPath(), "Broken.json")
        Dim margin = AddIn.Pro.Defaults.TimelineDefaults.LeftMargin
        Try
            AddIn.Pro.Defaults.TimelineDefaults.LeftMargin = 1.75
            ' The JSON is cut off after a comma, so it cannot parse. The load must return False
            ' and leave the 1.75 margin as it was, rather than applying the 0.5 it partly
            ' contains.
            IO.File.WriteAllText(file, "{""TimelineDefaults"": {""LeftMargin"": 0.5,")

            Assert.False(MileVo.SettingsTemplate.DeSerializeSettingsTemplate(file))
            Assert.Equal(1.75, AddIn.Pro.Defaults.TimelineDefaults.LeftMargin)
        Finally
            IO.File.Delete(file)
            AddIn.Pro.Defaults.TimelineDefaults.LeftMargin = margin
        End Try
    End Sub

End Class
