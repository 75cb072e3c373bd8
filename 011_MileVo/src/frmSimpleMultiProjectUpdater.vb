' Keeps a list of Microsoft Project file paths and writes their task dates onto shapes on the
' active PowerPoint slide. Load restores saved paths that still exist on disk. Browse appends
' picked files and saves the whole list through UpdaterFormUtilities. Clear All empties both the
' list box and Globals.PresentationPro.BrowsedFiles. The update handler processes the files in
' list order, keeps the earliest start and latest finish across them, closes whatever it opened,
' and then adjusts the slide timeline once to that combined range.
Imports CyraVik.Common.Forms
Imports CyraVik.Common.TextServices.Framework

Public Class frmSimpleMultiProjectUpdater

    Private Sub frmUpdateProjectsList_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Starts from an empty list so only saved paths that still exist are shown; missing paths
        ' are skipped here but are not removed from the saved list.
        lstProjectFiles.Items.Clear()
        btnUpdateDates.Enabled = False
        Dim BrowsedFiles As List(Of String) = UpdaterFormUtilities.GetExistingBrowsedFiles()
        If BrowsedFiles.Any Then
            For Each browsedFile In BrowsedFiles
                If IO.File.Exists(browsedFile) Then
                    lstProjectFiles.Items.Add(browsedFile)
                End If
            Next
        End If
        If lstProjectFiles.Items.Count > 0 Then
            btnUpdateDates.Enabled = True
        Else
            btnUpdateDates.Enabled = False
        End If
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        ' Nothing means no selection was returned, and the current list stays unchanged.
        Dim ReturnFileNames() As String = MSPUtilities.BrowseForProjectFiles()
        If ReturnFileNames IsNot Nothing Then
            For iProjLoop As Integer = 0 To UBound(ReturnFileNames)
                ' The list box does not filter duplicates, so picking a file again adds a second
                ' entry.
                lstProjectFiles.Items.Add(ReturnFileNames(iProjLoop))
            Next
            btnUpdateDates.Enabled = True
        End If
        If lstProjectFiles.Items.Count > 0 Then
            ' Saves the full list, including entries restored at Load, so the next Load can
            ' restore it.
            UpdaterFormUtilities.RefreshBrowsedFiles(lstProjectFiles.Items.Cast(Of String)().ToList())
        End If
    End Sub

    Private Sub btnClearAll_Click(sender As Object, e As EventArgs) Handles btnClearAll.Click
        lstProjectFiles.Items.Clear()
        btnUpdateDates.Enabled = False
        ' Also clears the shared saved list so the next Load starts empty.
        Globals.PresentationPro.BrowsedFiles.Clear()
    End Sub

    ''' <summary>
    ''' This is the Sub called when the "UPDATE DATES" button is clicked.  It is the main event for reading data from Microsoft Project.  It calls MSPUpdater to do the work with this data.
    ''' </summary>
    Private Sub btnUpdateDates_Click(sender As Object, e As EventArgs) Handles btnUpdateDates.Click
        Dim iProjLoop As Integer
        Dim oMSPUpdater As MSPUpdater = Nothing
        Dim oActiveProject As NetOffice.MSProjectApi.Project
        ' These are sentinels: the first updater's MinStart and MaxFinish always replace them.
        ' With starts on day 10 and day 4, dMinStart ends at day 4.
        Dim dMinStart As Date = Date.MaxValue
        Dim dMaxFinish As Date = Date.MinValue
        SetControlsBusyStatus(True)
        Cursor.Current = Cursors.WaitCursor
        Try
            ' Groups every shape change from this run into one PowerPoint undo step.
            Globals.PresentationPro.PPTApp.StartNewUndoEntry()
            ' Checked once before the loop to decide whether Project itself must be closed at the
            ' end.
            Dim bProjectWasAlreadyOpen As Boolean = MSPUtilities.ProjectIsOpen()
            Try
                For iProjLoop = 0 To lstProjectFiles.Items.Count - 1
                    If IO.File.Exists(CStr(lstProjectFiles.Items(iProjLoop))) Then
                        Dim bFileIsOpen As Boolean
                        ' If Project was not running, no file can already be open, so every file
                        ' counts as opened by this run.
                        If bProjectWasAlreadyOpen Then
                            bFileIsOpen = MSPUtilities.IsProjectFileOpen(CStr(lstProjectFiles.Items(iProjLoop)))
                        Else
                            bFileIsOpen = False
                        End If
                        oActiveProject = MSPUtilities.SetProjectObject(CStr(lstProjectFiles.Items(iProjLoop)))
                        Try
                            ' Dates are read only for projects with a category. For a blank
                            ' category, the updater is still built so the Finally block can close
                            ' the file and so Pres and SlideID are set.
                            If Not String.IsNullOrWhiteSpace(MSPUtilities.GetProjectCategory(oActiveProject)) Then
                                oMSPUpdater = New MSPUpdater(oActiveProject, MSPUtilities.GetProjectCategory(oActiveProject), Nothing)
                                oMSPUpdater.UpdateAllShapesDatesToMSP(PPTUtilities.GetActivePpt, PPTUtilities.GetActiveSlideID)
                                If oMSPUpdater.MinStart < dMinStart Then
                                    dMinStart = oMSPUpdater.MinStart
                                End If
                                If oMSPUpdater.MaxFinish > dMaxFinish Then
                                    dMaxFinish = oMSPUpdater.MaxFinish
                                End If
                            Else
                                oMSPUpdater = New MSPUpdater(oActiveProject, "", Nothing)
                                oMSPUpdater.Pres = PPTUtilities.GetActivePpt
                                oMSPUpdater.SlideID = PPTUtilities.GetActiveSlideID
                                MsgBox(String.Format("No category is set in the {0} project. In order for updated data to be read, you must set a unique value for the project's category in Microsoft Project.", lstProjectFiles.Items(iProjLoop)), MsgBoxStyle.Exclamation, "BRASATEC Presentation Professional")

                            End If
                        Finally
                            ' Files the user already had open are left open.
                            If Not bFileIsOpen And oMSPUpdater IsNot Nothing Then
                                oMSPUpdater.CloseProjectFile()
                            End If
                        End Try
                    Else
                        MsgBox(String.Format("{0} could not be found. Could it have been moved, deleted, or renamed?", lstProjectFiles.Items(iProjLoop)), MsgBoxStyle.Exclamation, "BRASATEC Presentation Professional")
                    End If
                Next
            Finally
                ' Closes Project only if this run started it, using the last updater created.
                If Not bProjectWasAlreadyOpen And oMSPUpdater IsNot Nothing Then
                    oMSPUpdater.CloseMSProject()
                End If
            End Try
            ' Both sentinels change only when at least one file with a category was processed;
            ' otherwise the timeline is not touched.
            If dMinStart <> Date.MaxValue And dMaxFinish <> Date.MinValue Then
                Task.CheckTimelineAndAdjustShapes(oMSPUpdater.Pres, oMSPUpdater.SlideID, dMinStart, dMaxFinish)
            End If
        Finally
            ' Buttons and cursor are restored even if an exception occurs, but the completion
            ' message appears only when none escapes.
            SetControlsBusyStatus(False)
            Cursor.Current = Cursors.Default
        End Try
        MsgBox("Update complete", MsgBoxStyle.Information, "BRASATEC Presentation Professional")
    End Sub

    Private Sub SetControlsBusyStatus(IsBusy As Boolean)
        If IsBusy Then
            btnBrowse.Enabled = False
            btnClearAll.Enabled = False
            btnUpdateDates.Enabled = False
        Else
            btnBrowse.Enabled = True
            btnClearAll.Enabled = True
            btnUpdateDates.Enabled = True
        End If
    End Sub

End Class
