''' <summary>
''' Shows how the task display options look on a slide.
''' </summary>
Public Class frmDisplayExamples

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
