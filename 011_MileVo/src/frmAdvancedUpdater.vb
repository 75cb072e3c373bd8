''' <summary>
''' Lets the user update task shapes, optionally using a Microsoft Project file chosen from the open
''' projects or by browsing. On load, the form creates its UpdaterFormUtilities controller and fills
''' the file list. The button handlers then delegate to that controller. While an update runs,
''' SetControlsBusyStatus disables the inputs, then restores them to match the read-from-Project
''' checkbox.
''' </summary>
Public Class frmAdvancedUpdater
    ''' <summary>
    ''' Created in the Load handler; the click handlers rely on it being set.
    ''' </summary>
    Private _updaterFrmControler As UpdaterFormUtilities

    Private Sub frmUpdater_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        _updaterFrmControler = New UpdaterFormUtilities(Me)
        Cursor.Current = Cursors.WaitCursor
        _updaterFrmControler.LoadTaskControls()
        PopulateOpenProjects()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub PopulateOpenProjects()
        Dim openProj As String()

        openProj = MSPUtilities.GetOpenProjectFileNames

        ' With no open projects the list is left empty and its text is not set.
        If openProj IsNot Nothing Then
            For i As Integer = 0 To UBound(openProj)
                cboMSPFilePath.Items.Add(openProj(i))
            Next

            ' Preselects the active project among the listed open ones.
            cboMSPFilePath.Text = MSPUtilities.GetActiveProjectFileName
        End If
    End Sub

    Private Sub btnUpdateTaskShapes_Click(sender As Object, e As EventArgs) Handles btnUpdateTaskShapes.Click
        SetControlsBusyStatus(True)
        Try
            _updaterFrmControler.UpdateTaskShapes(chkReadMSP.Checked)
        Finally
            SetControlsBusyStatus(False)
        End Try
    End Sub

    Private Sub btnShowAdvancedMSPUpdateOptions_Click(sender As Object, e As EventArgs) Handles btnShowAdvancedMSPUpdateOptions.Click
        _updaterFrmControler.ShowAdvancedUpdateOptions()
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        Dim filePath As String

        filePath = MSPUtilities.BrowseForProjectFile()
        ' Adds only a non-empty path not already listed. The text is set regardless, so an empty
        ' result clears the box.
        If filePath <> "" And Not cboMSPFilePath.Items.Contains(filePath) Then
            cboMSPFilePath.Items.Add(filePath)
        End If

        cboMSPFilePath.Text = filePath

    End Sub

    Private Sub chkReadMSP_CheckedChanged(sender As Object, e As EventArgs) Handles chkReadMSP.CheckedChanged
        If chkReadMSP.Checked = True Then
            lblMSProjectFile.Enabled = True
            cboMSPFilePath.Enabled = True
            btnBrowse.Enabled = True
            btnShowAdvancedMSPUpdateOptions.Enabled = True
        Else
            lblMSProjectFile.Enabled = False
            cboMSPFilePath.Enabled = False
            btnBrowse.Enabled = False
            btnShowAdvancedMSPUpdateOptions.Enabled = False
        End If
    End Sub

    Private Sub SetControlsBusyStatus(ByVal IsBusy As Boolean)
        If IsBusy = True Then
            cboMSPFilePath.Enabled = False
            btnBrowse.Enabled = False
            btnShowAdvancedMSPUpdateOptions.Enabled = False
            btnUpdateTaskShapes.Enabled = False
        Else
            ' Restored from the checkbox rather than to True, so controls disabled by an unchecked
            ' box stay disabled.
            cboMSPFilePath.Enabled = chkReadMSP.Checked
            btnBrowse.Enabled = chkReadMSP.Checked
            btnShowAdvancedMSPUpdateOptions.Enabled = chkReadMSP.Checked
            btnUpdateTaskShapes.Enabled = True
        End If
    End Sub
End Class
