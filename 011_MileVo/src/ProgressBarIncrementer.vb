''' <summary>
''' Shows a progress form centered in the presentation window and advances its bar in steps. Call
''' ShowProgressBarForm first, then IncrementProgressBar repeatedly, then CloseProgressBarForm or
''' Dispose; both dispose the form. Each increment adds round(100 / total × _currentProgressBarPct,
''' 1) × 10, and _currentProgressBarPct stays 1, so a total of 4 adds 250 per call. A total of 0
''' makes CInt overflow, and the catch then fills the bar to Maximum.
''' </summary>
Public Class ProgressBarIncrementer
    Implements IDisposable

    Private _totIncrements As Integer
    Private _currentProgressBarPct As Integer
    Private _progressBarForm As frmProgressBar

    Public Sub New(TotalIncrements As Integer)
        _totIncrements = TotalIncrements
        _currentProgressBarPct = 1
        _progressBarForm = New frmProgressBar

    End Sub
    Public Sub ShowProgressBarForm(Optional ProgressMessage As String = "Processing...")
        _progressBarForm.lblProcessText.Text = ProgressMessage
        _progressBarForm.ShowCenteredIn(PresentationPro.PPTWindow)
    End Sub
    Public Sub IncrementProgressBar()
        Try
            _progressBarForm.pbMain.Increment(CInt((Math.Round(100 / _totIncrements * _currentProgressBarPct, 1)) * 10))
        Catch ex As Exception
            _progressBarForm.pbMain.Increment(_progressBarForm.pbMain.Maximum)
        End Try
        _progressBarForm.Refresh()
    End Sub
    Public Sub CloseProgressBarForm()
        Try
            _progressBarForm.pbMain.Increment(_progressBarForm.pbMain.Maximum)
            _progressBarForm.Dispose()
        Catch ex As Exception
            'Do Nothing
        End Try

    End Sub

    Protected Overridable Sub Dispose(disposing As Boolean)
        If (disposing) Then
            _progressBarForm.Dispose()
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
