Imports CyraVik.WPF.Extended
Imports Excel = Microsoft.Office.Interop.Excel

Public Class ExcelExporter

    ''' <summary>
    ''' Exports one slide's task shapes to a new, visible Excel workbook, one row per shape after a
    ''' header row, sorted by position on the slide.
    ''' </summary>
    Public Shared Sub ExportTaskShapesToExcel(ByVal Pres As Microsoft.Office.Interop.PowerPoint.Presentation, ByVal SlideID As Integer)

        'Get rid of any non-complying task shapes on this slide
        Task.CleanTaskShapes(Pres, SlideID)

        'Create a reference to a new Excel Application and create books/sheets like usual
        Dim oExcel As Excel.Application = ExcelUtilities.ExcelHelper.GetExcelApplicationObject()
        ' Only main task shapes are exported, so each one gets exactly one row.
        Dim TaskShapeArray() As PowerPoint.Shape = Task.GetOnlyMainTaskShapeArray(Pres, SlideID)
        Dim oBook As Excel.Workbook
        Dim oSheet As Excel.Worksheet
        Dim i As Integer

        'Put a progress bar on screen so you know something is happening
        Dim pbi As New ProgressBarIncrementer(TaskShapeArray.Length + 1)

        'Sort the array of task shapes we just grabbed (top-left to bottom-rightish)
        TaskShapeArray = ArrayUtilities.SortShapeArrayTopToBottom(TaskShapeArray)

        'Show the Task Export form on screen
        pbi.ShowProgressBarForm("Processing...")

        'Create a new Excel workbook and give it "Slide X Task Shapes" worksheet
        oBook = oExcel.Workbooks.Add
        pbi.IncrementProgressBar()

        ' Application.Sheets refers to the active workbook, which is the one just added, so the
        ' task sheet goes into that new book.
        oSheet = oExcel.Sheets.Add
        pbi.IncrementProgressBar()

        ' Screen updating and automatic calculation stay off from here until OptimizeExcelEnd, so
        ' the cell writes below do not redraw or recalculate one at a time.
        Extentions.OptimizeExcelStart(oExcel)

        'Create the Column headers to work off of
        CreateXlColumnHeaders(oSheet)

        'Start populating each row onscreen below the header that represent each task shape
        For i = 0 To (TaskShapeArray.Length) - 1

            'Add the shape ID
            oSheet.Cells(i + 2, 1).Value = Task.GetTaskShapeID(TaskShapeArray(i))

            'Add the most appropriate shape identifying name
            If Task.TaskIsFormattedGantt(TaskShapeArray(i)) Then
                ' Formatted Gantt shapes keep their label in a separate text box, so the name is
                ' read from there instead of the main shape text.
                oSheet.Cells(i + 2, 2).Value = Task.GetGanttTaskTextBox(TaskShapeArray(i)).TextFrame.TextRange.Text
            Else
                oSheet.Cells(i + 2, 2).Value = Task.GetTaskMainText(TaskShapeArray(i))
            End If

            'Add the task shape type
            oSheet.Cells(i + 2, 3).Value = Task.GetTaskShapeType(TaskShapeArray(i))

            'Add the task shape start date
            oSheet.Cells(i + 2, 4).Value = Task.GetTaskShapeStart(TaskShapeArray(i))

            'Add the task shape end date
            oSheet.Cells(i + 2, 5).Value = Task.GetTaskShapeFinish(TaskShapeArray(i))

            'Add the linked MSP Unique ID
            'Well this works great unless there is no UID and then I get a 9014 Array bounds exception.
            Try
                ' The leading apostrophe makes Excel store the list as text, so "12,34" is not
                ' read as a number. If no IDs come back, String.Join gets Nothing and throws, and
                ' the catch leaves the cell empty.
                oSheet.Cells(i + 2, 6).Value = "'" & String.Join(",", Extentions.ToStringArray(Task.GetTaskShapeMSPReferenceUIDs(TaskShapeArray(i))))
            Catch ex As Exception
                ' Any failure while reading the linked IDs blanks only this cell, so one bad shape
                ' does not stop the export.
                oSheet.Cells(i + 2, 6).Value = String.Empty
            End Try

            'Add the linked MSP category
            oSheet.Cells(i + 2, 7).value = Task.GetTaskShapeMSPCategory(TaskShapeArray(i))

            ' Each loop pass adds one step, after the two steps for creating the workbook and the
            ' sheet.
            pbi.IncrementProgressBar()
        Next

        'Add autofit to the columns just because it is nice
        oSheet.Columns.AutoFit

        'Close the Task Export form
        pbi.CloseProgressBarForm()

        'Return Excel to its normal calculation mode and screen updating
        Extentions.OptimizeExcelEnd(oExcel)

        'Now that everything as been sorted out and populated, 
        'make the damn thing visible and have it active and on top.
        oExcel.Visible = True
        ' The book is activated before the sheet so that ActiveWindow below is this workbook's
        ' window.
        oBook.Activate()
        oSheet.Activate()

        'Also, add panes so the top row holding column identifiers does not scroll off the page and also 
        'so you can't mess with the actual top row (and break everything again!)
        oExcel.ActiveWindow.Split = False
        oExcel.ActiveWindow.SplitRow = 1
        ' With SplitRow = 1, freezing keeps the header row in place while the data rows scroll.
        oExcel.ActiveWindow.FreezePanes = True

    End Sub

    'Private subs and functions
    Private Shared Sub CreateXlColumnHeaders(ByVal ws As Excel.Worksheet)
        ' The name comes from the active slide number, not the slide ID. It is unique because the
        ' workbook is new and short enough for Excel's sheet-name limit.
        ws.Name = "Slide " & PPTUtilities.GetActiveSlideNumber() & " Task Shapes"
        ws.Cells(1, 1).Value = "Shape ID"
        ws.Cells(1, 2).Value = "Shape Name"
        ws.Cells(1, 3).Value = "Task Shape Type"
        ws.Cells(1, 4).Value = "Start"
        ws.Cells(1, 5).Value = "Finish"
        ws.Cells(1, 6).Value = "Linked MSP Unique ID(s)"
        ws.Cells(1, 7).Value = "Linked MSP Category"
        ws.Cells(1, 7).AddComment("Used for slides that have shapes imported from multiple MS Project files")
        SetTopRowStyle(ws.Range(ws.Cells(1, 1), ws.Cells(1, 7)))
    End Sub

    Private Shared Sub SetTopRowStyle(ByVal rng As Excel.Range)
        ' This sets the height of the whole first row, not just the seven header cells.
        rng.EntireRow.RowHeight = 20
        rng.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        rng.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        rng.Interior.Color = System.Drawing.ColorTranslator.FromHtml("#D9D9D9")
        ExcelUtilities.ExcelHelper.SetAllBorders(rng)
    End Sub

End Class
