Public Class InputValidation

    ''' <summary>
    ''' Each failed check appends one line to msg and adds one to errCount, so a caller can check
    ''' several controls and report once. For example, two failures starting from errCount 0 leave
    ''' 2, and msg then begins with a line break. Only failures change BackColor; passing input
    ''' leaves the colour as it was.
    ''' </summary>
    Public Shared Sub CheckControlInput(ctrl As Control, controlNameForMessage As String, ByRef errCount As Integer, ByRef msg As String,
                                   Optional comboxBoxOptions As Boolean = False)
        Dim ctlType As String
        Dim i As Integer
        Dim Options(0) As String

        ctlType = ctrl.GetType.ToString
        Select Case True
            Case InStr(LCase(ctlType), "combobox")
                Dim cBox As ComboBox
                cBox = ctrl
                If comboxBoxOptions = True Then 'check that input is one of the options given
                    ' With no items this creates an empty array, and InputIsValidOption then
                    ' returns False, so any text fails.
                    ReDim Options(cBox.Items.Count - 1)         ' Set size of options array
                    For i = 0 To cBox.Items.Count - 1
                        Options(i) = cBox.Items(i)         ' Add each entry to options array
                    Next
                    If InputIsValidOption(cBox.Text, Options) = False Then
                        errCount += 1
                        msg = msg & vbCrLf & "Please enter a valid input for " & controlNameForMessage
                        ' If custom option changes color to indicate error
                        ctrl.BackColor = ColorTranslator.FromHtml("#FF9999")   ' Change input box color to red
                    End If
                Else   ' Check that input is numeric
                    If InputIsNumeric(cBox.Text) = False Then
                        errCount += 1
                        msg = msg & vbCrLf & "Please enter a valid number value for " & controlNameForMessage
                        ' If chance is not a number, changes color to indicate error
                        ctrl.BackColor = ColorTranslator.FromHtml("#FF9999")   ' Change input box color to red
                    End If
                End If

            Case InStr(LCase(ctlType), "numericupdown")
                ' The Decimal Value is converted to text before the integer check.
                If InputIsInteger(CType(ctrl, NumericUpDown).Value) = False Then
                    errCount += 1
                    msg = msg & vbCrLf & "Please enter a valid whole number for " & controlNameForMessage
                    ' If chance is not a whole number, changes color to indicate error
                    ctrl.BackColor = ColorTranslator.FromHtml("#FF9999")   ' Change input box color to red
                End If

        End Select

    End Sub

    ''' <summary>
    ''' CInt rounds a fraction instead of failing, so "3.7" converts to 4 and returns True. Only
    ''' text that cannot convert, or lies outside the Int32 range, returns False.
    ''' </summary>
    Public Shared Function InputIsInteger(ByVal value As String) As Boolean
        ' Checks if value is numeric
        '  Then checks that it is a whole number.  If it is, then OKay

        Dim ex As Exception

        Try
            'Convert string to an int
            Dim wholeNumber As Integer = CInt(value)
            InputIsInteger = True
        Catch ex
            InputIsInteger = False
        End Try

    End Function

    Public Shared Function InputIsNumeric(ByVal value As String) As Boolean
        ' Checks if value is numeric

        If IsNumeric(value) = True Then
            InputIsNumeric = True
        Else
            InputIsNumeric = False
        End If

    End Function

    ''' <summary>
    ''' The comparison ignores case through LCase. An empty options array returns False. options is
    ''' only read, never changed.
    ''' </summary>
    Public Shared Function InputIsValidOption(ByVal value As String, ByRef options() As String) As Boolean
        ' checks whether options given was one of the options in the combo box.

        Dim i As Integer

        InputIsValidOption = False
        For i = 0 To UBound(options)
            If LCase(value) = LCase(options(i)) Then
                InputIsValidOption = True      'Input is in the combo box list.
            End If
        Next
    End Function

    ''' <summary>
    ''' Unlike CheckControlInput, a valid entry resets BackColor to white, so the red mark clears
    ''' once the text matches an item.
    ''' </summary>
    Public Shared Function ComboBoxInputIsValidOption(box As ComboBox, Optional ignoreCase As Boolean = True) As Boolean
        ' Takes a combobox and checks whether the current option is one of the items it
        '  contains.  If not, it changes the background color to indicate error
        '  Returns: True if ok, False if not ok
        Dim optons() As String
        Dim i As Integer
        Dim value As String

        ComboBoxInputIsValidOption = False
        ReDim optons(box.Items.Count - 1)
        For i = 0 To box.Items.Count - 1
            If ignoreCase = True Then
                optons(i) = CStr(box.Items(i)).ToLower
            Else
                optons(i) = box.Items(i)
            End If
        Next

        If ignoreCase = True Then
            value = box.Text.ToLower
        Else
            value = box.Text
        End If

        If InputIsValidOption(value, optons) = False Then        ' Compare the text in the box with item list
            box.BackColor = ColorTranslator.FromHtml("#FF9999")  ' Change input box color to red if not
            ComboBoxInputIsValidOption = False
        Else
            box.BackColor = Color.White
            ComboBoxInputIsValidOption = True
        End If

    End Function

    ' This subroutine was used for the new task properties dialog box where I wanted
    '  to change the color of the combobox but did not take a count of erros.
    Public Shared Sub CheckComboBoxIsValidOption(box As ComboBox, Optional ignoreCase As Boolean = True)
        ' Takes a combobox and checks whether the current option is one of the items it
        '  contains.  If not, it changes the background color to indicate error
        Dim optons(box.Items.Count - 1) As String
        Dim i As Integer
        Dim value As String

        For i = 0 To box.Items.Count - 1
            If ignoreCase = True Then
                optons(i) = box.Items(i).ToLower
            Else
                optons(i) = box.Items(i)
            End If
        Next

        If ignoreCase = True Then
            value = box.Text.ToLower
        Else
            value = box.Text
        End If

        If InputIsValidOption(value, optons) = False Then        ' Compare the text in the box with item list
            box.BackColor = ColorTranslator.FromHtml("#FF9999")  ' Change input box color to red if not
        Else
            box.BackColor = Color.White
        End If

    End Sub

    ''' <summary>
    ''' Each character is checked on its own, so digits, commas and spaces pass in any order: "12,
    ''' 34" and "1,,2" are accepted, "12;34" is not. An empty or all-space string passes because the
    ''' later check needs non-blank text, while "," alone fails. A Nothing string throws on Length.
    ''' </summary>
    Public Shared Function MSPUIDInputIsOkay(UIDString As String) As Boolean
        Dim i As Integer
        Dim Illegal As Boolean = False
        Dim Numeric As Boolean = False
        ' Will return True if all values are numneric OR just a comma or a space
        For i = 0 To UIDString.Length - 1
            If InputIsInteger(UIDString(i)) = False Then
                Select Case True
                    Case UIDString(i) = ",", UIDString(i) = " "
                    Case Else
                        Illegal = True
                        Exit For
                End Select
            Else
                Numeric = True
            End If
        Next

        ' Check that there is a numeric value in the string, not just commas and spaces
        If Numeric = False And Trim(UIDString) <> "" Then Illegal = True

        MSPUIDInputIsOkay = Not Illegal
    End Function

    ''' <summary>
    ''' The text must be numeric and at least 1. "0.5" fails, "1" passes, and there is no upper
    ''' limit.
    ''' </summary>
    Public Shared Function FontSizeIsOkay(fontSize As String) As Boolean
        If IsNumeric(fontSize) = True Then
            If CDbl(fontSize) < 1 Then
                FontSizeIsOkay = False
            Else
                FontSizeIsOkay = True
            End If
        Else
            FontSizeIsOkay = False
        End If
    End Function
End Class
