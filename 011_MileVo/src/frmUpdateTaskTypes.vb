' Applies one chosen task legend type to the selected task shapes on the active slide. Load fills
' the combo box and preselects its first item. Update cleans the slide's task shapes, then
' overrides the selected shapes' types in one undo entry.
Imports PPt = Microsoft.Office.Interop.PowerPoint
Imports CyraVik.Common.Forms

Public Class frmUpdateTaskTypes

    Private Sub frmUpdateTaskTypes_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call ComboBoxPopulator.PopulateTaskLegendTypes(cboTaskTypes, True)
        cboTaskTypes.Text = cboTaskTypes.Items.Item(0).ToString
    End Sub

    Private Sub btnUpdateTaskTypes_Click(sender As Object, e As EventArgs) Handles btnUpdateTaskTypes.Click
        Dim pres As PPt.Presentation = PPTUtilities.GetActivePpt()
        Dim iSlideID As Integer = PPTUtilities.GetActiveSlideID()
        ' Cleaning runs before the chosen type is checked, so it happens even when the type is
        ' blank.
        Task.CleanTaskShapes(pres, iSlideID)
        If Not String.IsNullOrWhiteSpace(cboTaskTypes.Text) Then
            pres.Application.StartNewUndoEntry()
            TaskTypeOverrider.OverrideSelectedTaskShapeTypes(cboTaskTypes.Text, True)
        Else
            MsgBox("Please select a valid Task Type.", vbCritical, "BRASATEC Presentation Professional")
        End If
    End Sub
End Class
