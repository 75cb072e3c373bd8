' A form that collects project files and then updates task shapes from them. Load creates the
' controller, loads the task controls and refills the list box with stored file names whose files
' still exist. Browse appends the chosen files and passes the whole list back to be stored. Clear
' empties both the list box and the shared browsed-files collection. Update calls the controller
' with the read-project-files flag. The checkbox handler then sets which buttons are usable.
Imports System.IO

Public Class frmAdvancedMultiProjectUpdater
    Private _updaterFrmControler As UpdaterFormUtilities

    Private Sub frmAdvancedMultiProjectUpdater_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The controller is built here with a reference to this form, so handlers that use it only
        ' work after Load has run.
        _updaterFrmControler = New UpdaterFormUtilities(Me)

        Cursor.Current = Cursors.WaitCursor
        _updaterFrmControler.LoadTaskControls()

        Dim existingBrowsedFiles As List(Of String) = UpdaterFormUtilities.GetExistingBrowsedFiles()
        If existingBrowsedFiles.Any() Then
            'load some file names into the list box (file name and extension - project files selected by the user.)
            For Each fileName As String In existingBrowsedFiles
                ' Names of deleted or moved files are skipped in the list box, but the stored list
                ' is not pruned here.
                If System.IO.File.Exists(fileName) Then
                    lstProjectFiles.Items.Add(fileName)
                End If
            Next
        End If

        If lstProjectFiles.Items.Count > 0 Then
            btnUpdateDates.Enabled = True
        Else
            btnUpdateDates.Enabled = False
        End If

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub SetControlsBusyStatus(IsBusy As Boolean)
        If IsBusy Then
            btnBrowse.Enabled = False
            btnClearAll.Enabled = False
            btnShowAdvancedMSPUpdateOptions.Enabled = False
            btnUpdateDates.Enabled = False
        Else
            btnBrowse.Enabled = True
            btnClearAll.Enabled = True
            btnShowAdvancedMSPUpdateOptions.Enabled = True
            btnUpdateDates.Enabled = True
        End If
    End Sub

    Private Sub btnUpdateDates_Click(sender As Object, e As EventArgs) Handles btnUpdateDates.Click
        Call SetControlsBusyStatus(True)

        Cursor.Current = Cursors.WaitCursor
        Try
            ' The checkbox state goes to the controller unchanged, so the update can run whether
            ' or not project files are read.
            _updaterFrmControler.UpdateTaskShapes(chkReadMSP.Checked)

            Cursor.Current = Cursors.Default

            ' This message appears only if UpdateTaskShapes returns without throwing.
            MsgBox("Update complete", vbInformation, "BRASATEC Presentation Professional")
        Finally
            Call SetControlsBusyStatus(False)
            ' The busy reset above enables every button. Rerunning the checkbox handler then
            ' disables any button that should stay off for the current checkbox state and list
            ' count, and it does this even after a failed update.
            Call chkReadMSP_CheckedChanged(chkReadMSP, EventArgs.Empty)
        End Try
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click

        Dim filesBrowsed() As String = MSPUtilities.BrowseForProjectFiles()

        ' Nothing is returned when the dialog is cancelled, and the list is left as it was.
        If filesBrowsed IsNot Nothing Then
            Dim i As Integer
            'load some file names into the list box (file name and extension - project files selected by the user.)
            For i = 0 To UBound(filesBrowsed)
                Me.lstProjectFiles.Items.Add(filesBrowsed(i))
            Next

            btnUpdateDates.Enabled = True
        End If

        If lstProjectFiles.Items.Count > 0 Then
            ' The full list box contents are passed, not just the new picks, so the stored list
            ' matches what is shown.
            UpdaterFormUtilities.RefreshBrowsedFiles(lstProjectFiles.Items.Cast(Of String)().ToList())
        End If
    End Sub

    Private Sub btnClearAll_Click(sender As Object, e As EventArgs) Handles btnClearAll.Click
        lstProjectFiles.Items.Clear()
        btnUpdateDates.Enabled = False

        Call Globals.PresentationPro.BrowsedFiles.Clear()
    End Sub

    Private Sub btnShowAdvancedMSPUpdateOptions_Click(sender As Object, e As EventArgs) Handles btnShowAdvancedMSPUpdateOptions.Click
        _updaterFrmControler.ShowAdvancedUpdateOptions()
    End Sub

    Private Sub chkReadMSP_CheckedChanged(sender As Object, e As EventArgs) Handles chkReadMSP.CheckedChanged
        If chkReadMSP.Checked Then
            btnBrowse.Enabled = True
            btnClearAll.Enabled = True
            btnShowAdvancedMSPUpdateOptions.Enabled = True

            If lstProjectFiles.Items.Count > 0 Then
                btnUpdateDates.Enabled = True
            Else
                btnUpdateDates.Enabled = False
            End If
        Else
            btnBrowse.Enabled = False
            btnClearAll.Enabled = False
            btnShowAdvancedMSPUpdateOptions.Enabled = False

            ' When project files are not read, updating does not depend on the list, so the button
            ' is enabled even if the list is empty.
            btnUpdateDates.Enabled = True
        End If
    End Sub
End Class
