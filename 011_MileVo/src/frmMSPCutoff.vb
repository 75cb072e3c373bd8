''' <summary>
''' Asks which of the remaining selected tasks ends the current page of a multi-page import.
''' CutoffUID stays -1 when the form is closed without a choice.
''' </summary>
Public Class frmMSPCutoff

    Public Prj As NetOffice.MSProjectApi.Project
    Public UIDs() As Integer
    Public CutoffUID As Integer = -1

    Private Sub frmMSPCutoff_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lstTasks.Items.Clear()
        For Each uid As Integer In UIDs
            lstTasks.Items.Add(uid & " - " & Prj.Tasks.UniqueID(uid).Name)
        Next
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If lstTasks.SelectedIndex < 0 Then Exit Sub
        CutoffUID = UIDs(lstTasks.SelectedIndex)
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        CutoffUID = -1
        Me.Hide()
    End Sub

End Class
