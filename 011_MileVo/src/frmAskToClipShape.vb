''' <summary>
''' Asks whether a task that runs past the timeline is clipped. Result is vbYes or vbNo;
''' ApplyToAll keeps the answer for the rest of the run.
''' </summary>
Public Class frmAskToClipShape

    Public Result As Integer = vbNo
    Public ApplyToAll As Boolean

    Private Sub btnYes_Click(sender As Object, e As EventArgs) Handles btnYes.Click, btnNo.Click
        Result = If(sender Is btnYes, vbYes, vbNo)
        ApplyToAll = chkApplyToAll.Checked
        Me.Close()
    End Sub

End Class
