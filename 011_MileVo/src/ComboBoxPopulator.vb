Imports CyraVik
Imports FentaLin
Imports FentaLin.Timeline
Imports CyraVik.Common.TextServices
''' <summary>
''' Shared helpers that fill Windows Forms and WPF combo boxes with the add-in's choices. Nearly
''' every method comes as a Windows Forms and a WPF overload with the same entries in the same
''' order; change one and keep the other in step. Each method clears the box first, except the two
''' legend-type methods that append.
''' </summary>
Public Class ComboBoxPopulator

#Region "Population Functions"

    ''' <summary>
    ''' Eight scales from coarsest to finest. Combined entries such as "Quarterly &amp; Monthly" sit
    ''' between their two scales.
    ''' </summary>
    Public Shared Sub PopulateCBTimelineFormat(box As System.Windows.Forms.ComboBox)
        ' Items go in as plain strings, so SelectedItem hands back this exact text. Code that
        ' reads the choice must compare against these spellings, including the ampersand and the
        ' spaces around it in the combined entries. Index 0 is Yearly and index 7 is Hourly.
        With box
            ' Clearing first means a second call replaces the list instead of doubling it. It also
            ' drops any previous selection, because the selected item no longer exists, so a saved
            ' choice has to be set after this call. On a Windows Forms box whose DataSource is
            ' set, Items.Clear throws an ArgumentException instead of clearing.
            .Items.Clear()
            .Items.Add("Yearly")
            .Items.Add("Quarterly")
            .Items.Add("Quarterly & Monthly")
            .Items.Add("Monthly")
            .Items.Add("Monthly & Daily")
            .Items.Add("Daily")
            .Items.Add("Daily & Hourly")
            .Items.Add("Hourly")
        End With
    End Sub
    ''' <summary>
    ''' WPF twin of the scale list. Here Items is the control's ItemCollection, which throws an
    ''' InvalidOperationException on Clear or Add while ItemsSource is in use. The box therefore has
    ''' to be filled directly, not bound.
    ''' </summary>
    Public Shared Sub PopulateCBTimelineFormat(box As System.Windows.Controls.ComboBox)
        With box
            ' Clearing drops the old entries and leaves SelectedItem empty, so any selection must
            ' be set again after the eight entries are added.
            .Items.Clear()
            .Items.Add("Yearly")
            .Items.Add("Quarterly")
            .Items.Add("Quarterly & Monthly")
            .Items.Add("Monthly")
            .Items.Add("Monthly & Daily")
            .Items.Add("Daily")
            .Items.Add("Daily & Hourly")
            .Items.Add("Hourly")
        End With
    End Sub
    ''' <summary>
    ''' The list length is fixed by the current culture at the moment of the call. It has 15 entries
    ''' under en-US and 7 under any other culture name. Calling again after the culture changes
    ''' rebuilds the list with the other length.
    ''' </summary>
    Public Shared Sub PopulateCBQuarterFormat(box As System.Windows.Forms.ComboBox)
        With box
            .Items.Clear()

            ' These three plain patterns hold indexes 0 to 2 under every culture. They are the
            ' only entries whose position never moves.
            .Items.Add("Q#")
            .Items.Add("Q#-yy")
            .Items.Add("Q#-yyyy")
            ' Only the exact culture name en-US gets the GFQ and fiscal entries; en-GB, en-CA and
            ' the rest do not. The numbering entries then start at index 11 instead of 3, so find
            ' items by text rather than by index.
            If System.Globalization.CultureInfo.CurrentCulture.Name = "en-US" Then
                .Items.Add("GFQ#")
                .Items.Add("GFQ#-yy")
                .Items.Add("GFQ#-yyyy")
                ' The FY entries and the three "(Fiscal)" entries are only text here. This class
                ' adds strings and decides nothing about how a chosen pattern is rendered.
                .Items.Add("Q#-FYyy")
                .Items.Add("Q#-FYyyyy")
                .Items.Add("Q# (Fiscal)")
                .Items.Add("Q#-yy (Fiscal)")
                .Items.Add("Q#-yyyy (Fiscal)")
            End If
            ' These last four are numbering labels, not date patterns. They count up from the
            ' start or down from the end.
            .Items.Add("1;2;3;4; ... (From start)")
            ' Under en-US the four labels sit at indexes 11 to 14; elsewhere they sit at 3 to 6.
            ' The two from-start labels come before the two from-end labels, and each pair has a
            ' bare-number form followed by a Q-prefixed form.
            .Items.Add("Q1;Q2;Q3;Q4; ... (From start)")
            .Items.Add("4;3;2;1; ... (From end)")
            .Items.Add("Q4;Q3;Q2;Q1; ... (From end)")
        End With
    End Sub
    ''' <summary>
    ''' WPF twin of the quarter list: the same three fixed entries, the same en-US block and the
    ''' same four labels in the same order. Under one culture, an index names the same entry in both
    ''' UIs.
    ''' </summary>
    Public Shared Sub PopulateCBQuarterFormat(box As System.Windows.Controls.ComboBox)
        With box
            .Items.Clear()

            .Items.Add("Q#")
            .Items.Add("Q#-yy")
            .Items.Add("Q#-yyyy")
            ' Same en-US-only block as the Windows Forms overload: eight extra entries that shift
            ' the numbering labels from index 3 to 11.
            If System.Globalization.CultureInfo.CurrentCulture.Name = "en-US" Then
                .Items.Add("GFQ#")
                .Items.Add("GFQ#-yy")
                .Items.Add("GFQ#-yyyy")
                .Items.Add("Q#-FYyy")
                .Items.Add("Q#-FYyyyy")
                .Items.Add("Q# (Fiscal)")
                .Items.Add("Q#-yy (Fiscal)")
                .Items.Add("Q#-yyyy (Fiscal)")
            End If
            ' As in the Windows Forms overload, these labels land at indexes 11 to 14 under en-US
            ' and 3 to 6 otherwise.
            .Items.Add("1;2;3;4; ... (From start)")
            .Items.Add("Q1;Q2;Q3;Q4; ... (From start)")
            .Items.Add("4;3;2;1; ... (From end)")
            .Items.Add("Q4;Q3;Q2;Q1; ... (From end)")
        End With
    End Sub
    ''' <summary>
    ''' 43 entries: month patterns, then "yyyyMM", then four numbering labels.
    ''' </summary>
    Public Shared Sub PopulateCBMonthFormat(box As System.Windows.Forms.ComboBox)
        ' No month entry depends on the culture, so unlike the quarter and hour lists every index
        ' here is fixed. For example, "MMM" is always index 4 and "yyyyMM" is always index 38.
        With box
            .Items.Clear()
            ' The first four entries share the letters M and MM but differ by the " - number" and
            ' " - alpha" suffix. Text matching must use the whole string, because the pattern
            ' letters alone would confuse index 0 with index 2.
            .Items.Add("M - number")
            .Items.Add("MM - number")
            .Items.Add("M - alpha")
            .Items.Add("MM - alpha")
            .Items.Add("MMM")
            .Items.Add("MMMM")
            ' From here the patterns come in groups of four, one per month form M, MM, MMM and
            ' MMMM. Each group pairs them with one year form: -yy, -yyyy, /yy, /yyyy, then
            ' year-first with a dash and a slash. Eight groups fill indexes 6 to 37.
            .Items.Add("M-yy")
            .Items.Add("MM-yy")
            .Items.Add("MMM-yy")
            .Items.Add("MMMM-yy")
            .Items.Add("M-yyyy")
            .Items.Add("MM-yyyy")
            .Items.Add("MMM-yyyy")
            .Items.Add("MMMM-yyyy")
            .Items.Add("M/yy")
            .Items.Add("MM/yy")
            .Items.Add("MMM/yy")
            .Items.Add("MMMM/yy")
            .Items.Add("M/yyyy")
            .Items.Add("MM/yyyy")
            .Items.Add("MMM/yyyy")
            .Items.Add("MMMM/yyyy")
            .Items.Add("yy-M")
            .Items.Add("yy-MM")
            .Items.Add("yy-MMM")
            .Items.Add("yy-MMMM")
            .Items.Add("yyyy-M")
            .Items.Add("yyyy-MM")
            .Items.Add("yyyy-MMM")
            .Items.Add("yyyy-MMMM")
            .Items.Add("yy/M")
            .Items.Add("yy/MM")
            .Items.Add("yy/MMM")
            .Items.Add("yy/MMMM")
            .Items.Add("yyyy/M")
            .Items.Add("yyyy/MM")
            .Items.Add("yyyy/MMM")
            .Items.Add("yyyy/MMMM")
            ' "yyyyMM" is the only pattern with no separator and no single-digit or month-name
            ' variant. It stands alone at index 38, just ahead of the labels.
            .Items.Add("yyyyMM")
            ' Numbering labels, not date patterns. They count months up from the start or down
            ' from the end.
            .Items.Add("1;2;3;4; ... (From start)")
            ' The month labels take indexes 39 to 42 under every culture.
            .Items.Add("M1;M2;M3;M4; ... (From start)")
            .Items.Add("4;3;2;1; ... (From end)")
            .Items.Add("M4;M3;M2;M1; ... (From end)")
        End With

    End Sub
    ''' <summary>
    ''' Same 43 entries as the Windows Forms overload, in the same order, with the labels again at
    ''' indexes 39 to 42.
    ''' </summary>
    Public Shared Sub PopulateCBMonthFormat(box As System.Windows.Controls.ComboBox)
        With box
            .Items.Clear()
            .Items.Add("M - number")
            .Items.Add("MM - number")
            .Items.Add("M - alpha")
            .Items.Add("MM - alpha")
            .Items.Add("MMM")
            .Items.Add("MMMM")
            .Items.Add("M-yy")
            .Items.Add("MM-yy")
            .Items.Add("MMM-yy")
            .Items.Add("MMMM-yy")
            .Items.Add("M-yyyy")
            .Items.Add("MM-yyyy")
            .Items.Add("MMM-yyyy")
            .Items.Add("MMMM-yyyy")
            .Items.Add("M/yy")
            .Items.Add("MM/yy")
            .Items.Add("MMM/yy")
            .Items.Add("MMMM/yy")
            .Items.Add("M/yyyy")
            .Items.Add("MM/yyyy")
            .Items.Add("MMM/yyyy")
            .Items.Add("MMMM/yyyy")
            .Items.Add("yy-M")
            .Items.Add("yy-MM")
            .Items.Add("yy-MMM")
            .Items.Add("yy-MMMM")
            .Items.Add("yyyy-M")
            .Items.Add("yyyy-MM")
            .Items.Add("yyyy-MMM")
            .Items.Add("yyyy-MMMM")
            .Items.Add("yy/M")
            .Items.Add("yy/MM")
            .Items.Add("yy/MMM")
            .Items.Add("yy/MMMM")
            .Items.Add("yyyy/M")
            .Items.Add("yyyy/MM")
            .Items.Add("yyyy/MMM")
            .Items.Add("yyyy/MMMM")
            .Items.Add("yyyyMM")
            .Items.Add("1;2;3;4; ... (From start)")
            .Items.Add("M1;M2;M3;M4; ... (From start)")
            .Items.Add("4;3;2;1; ... (From end)")
            .Items.Add("M4;M3;M2;M1; ... (From end)")
        End With

    End Sub
    ''' <summary>
    ''' 72 entries. They end with six numbering labels: plain, D-prefixed and Day-prefixed, each
    ''' counted from the start and from the end.
    ''' </summary>
    Public Shared Sub PopulateCBDayFormat(box As System.Windows.Forms.ComboBox)
        ' This method has no culture check, so every culture gets all 72 entries. The six
        ' numbering labels always sit at indexes 66 to 71.
        With box
            .Items.Clear()
            ' The day-only patterns "d" and "dd" lead at indexes 0 and 1.
            .Items.Add("d")
            .Items.Add("dd")
            ' Eighteen day-and-month patterns without a year follow at indexes 2 to 19. Six are
            ' month-first, with a dash and then a slash; twelve are day-first, with d and dd
            ' forms, a dash and then a slash.
            .Items.Add("M-d")
            .Items.Add("MM-d")
            .Items.Add("MMM-d")
            .Items.Add("M/d")
            .Items.Add("MM/d")
            .Items.Add("MMM/d")
            .Items.Add("d-M")
            .Items.Add("d-MM")
            .Items.Add("d-MMM")
            .Items.Add("dd-M")
            .Items.Add("dd-MM")
            .Items.Add("dd-MMM")
            .Items.Add("d/M")
            .Items.Add("d/MM")
            .Items.Add("d/MMM")
            .Items.Add("dd/M")
            .Items.Add("dd/MM")
            .Items.Add("dd/MMM")
            ' Full dates start at index 20. Month-first dash dates fill 20 to 27 and month-first
            ' slash dates 28 to 34. Day-first dash dates fill 35 to 42 and day-first slash dates
            ' 43 to 49.
            .Items.Add("M-d-yy")
            .Items.Add("M-dd-yy")
            .Items.Add("MM-d-yy")
            .Items.Add("MM-dd-yy")
            .Items.Add("M-d-yyyy")
            .Items.Add("M-dd-yyyy")
            .Items.Add("MM-d-yyyy")
            .Items.Add("MM-dd-yyyy")
            .Items.Add("M/d/yy")
            .Items.Add("M/dd/yy")
            .Items.Add("MM/d/yy")
            .Items.Add("MM/dd/yy")
            .Items.Add("M/d/yyyy")
            .Items.Add("M/dd/yyyy")
            .Items.Add("MM/d/yyyy")
            .Items.Add("d-M-yy")
            .Items.Add("dd-M-yy")
            .Items.Add("d-MM-yy")
            .Items.Add("dd-MM-yy")
            .Items.Add("d-M-yyyy")
            .Items.Add("dd-M-yyyy")
            .Items.Add("d-MM-yyyy")
            .Items.Add("dd-MM-yyyy")
            .Items.Add("d/M/yy")
            .Items.Add("dd/M/yy")
            .Items.Add("d/MM/yy")
            .Items.Add("dd/MM/yy")
            .Items.Add("d/M/yyyy")
            .Items.Add("dd/M/yyyy")
            .Items.Add("d/MM/yyyy")
            ' Year-first dates fill indexes 50 to 65: dash forms at 50 to 57 and slash forms at 58
            ' to 65. Each block has two-digit years before four-digit years.
            .Items.Add("yy-M-d")
            .Items.Add("yy-M-dd")
            .Items.Add("yy-MM-d")
            .Items.Add("yy-MM-dd")
            .Items.Add("yyyy-M-d")
            .Items.Add("yyyy-M-dd")
            .Items.Add("yyyy-MM-d")
            .Items.Add("yyyy-MM-dd")
            .Items.Add("yy/M/d")
            .Items.Add("yy/M/dd")
            .Items.Add("yy/MM/d")
            .Items.Add("yy/MM/dd")
            .Items.Add("yyyy/M/d")
            .Items.Add("yyyy/M/dd")
            .Items.Add("yyyy/MM/d")
            .Items.Add("yyyy/MM/dd")
            ' The bare from-start label is index 66 and the bare from-end label is index 69. Each
            ' prefixed label sits one or two places after its bare form.
            .Items.Add("1;2;3;4; ... (From start)")
            .Items.Add("D1;D2;D3;D4; ... (From start)")
            .Items.Add("Day 1;Day 2;Day 3;Day 4; ... (From start)")
            .Items.Add("4;3;2;1; ... (From end)")
            .Items.Add("D4;D3;D2;D1; ... (From end)")
            .Items.Add("Day 4;Day 3;Day 2;Day 1; ... (From end)")
        End With
    End Sub
    ''' <summary>
    ''' Same 72 entries as the Windows Forms overload, in the same order, so a given index names the
    ''' same day pattern in both UIs.
    ''' </summary>
    Public Shared Sub PopulateCBDayFormat(box As System.Windows.Controls.ComboBox)
        With box
            .Items.Clear()
            .Items.Add("d")
            .Items.Add("dd")
            .Items.Add("M-d")
            .Items.Add("MM-d")
            .Items.Add("MMM-d")
            .Items.Add("M/d")
            .Items.Add("MM/d")
            .Items.Add("MMM/d")
            .Items.Add("d-M")
            .Items.Add("d-MM")
            .Items.Add("d-MMM")
            .Items.Add("dd-M")
            .Items.Add("dd-MM")
            .Items.Add("dd-MMM")
            .Items.Add("d/M")
            .Items.Add("d/MM")
            .Items.Add("d/MMM")
            .Items.Add("dd/M")
            .Items.Add("dd/MM")
            .Items.Add("dd/MMM")
            .Items.Add("M-d-yy")
            .Items.Add("M-dd-yy")
            .Items.Add("MM-d-yy")
            .Items.Add("MM-dd-yy")
            .Items.Add("M-d-yyyy")
            .Items.Add("M-dd-yyyy")
            .Items.Add("MM-d-yyyy")
            .Items.Add("MM-dd-yyyy")
            .Items.Add("M/d/yy")
            .Items.Add("M/dd/yy")
            .Items.Add("MM/d/yy")
            .Items.Add("MM/dd/yy")
            .Items.Add("M/d/yyyy")
            .Items.Add("M/dd/yyyy")
            .Items.Add("MM/d/yyyy")
            .Items.Add("d-M-yy")
            .Items.Add("dd-M-yy")
            .Items.Add("d-MM-yy")
            .Items.Add("dd-MM-yy")
            .Items.Add("d-M-yyyy")
            .Items.Add("dd-M-yyyy")
            .Items.Add("d-MM-yyyy")
            .Items.Add("dd-MM-yyyy")
            .Items.Add("d/M/yy")
            .Items.Add("dd/M/yy")
            .Items.Add("d/MM/yy")
            .Items.Add("dd/MM/yy")
            .Items.Add("d/M/yyyy")
            .Items.Add("dd/M/yyyy")
            .Items.Add("d/MM/yyyy")
            .Items.Add("yy-M-d")
            .Items.Add("yy-M-dd")
            .Items.Add("yy-MM-d")
            .Items.Add("yy-MM-dd")
            .Items.Add("yyyy-M-d")
            .Items.Add("yyyy-M-dd")
            .Items.Add("yyyy-MM-d")
            .Items.Add("yyyy-MM-dd")
            .Items.Add("yy/M/d")
            .Items.Add("yy/M/dd")
            .Items.Add("yy/MM/d")
            .Items.Add("yy/MM/dd")
            .Items.Add("yyyy/M/d")
            .Items.Add("yyyy/M/dd")
            .Items.Add("yyyy/MM/d")
            .Items.Add("yyyy/MM/dd")
            .Items.Add("1;2;3;4; ... (From start)")
            .Items.Add("D1;D2;D3;D4; ... (From start)")
            .Items.Add("Day 1;Day 2;Day 3;Day 4; ... (From start)")
            .Items.Add("4;3;2;1; ... (From end)")
            .Items.Add("D4;D3;D2;D1; ... (From end)")
            .Items.Add("Day 4;Day 3;Day 2;Day 1; ... (From end)")
        End With
    End Sub
    ''' <summary>
    ''' The result is 50 entries under en-US and 26 under any other culture: the pattern block
    ''' chosen below plus the six labels.
    ''' </summary>
    Public Shared Sub PopulateCBHourFormat(box As System.Windows.Forms.ComboBox)
        With box
            .Items.Clear()
            ' en-US gets 44 patterns, including the 12-hour h and hh forms with and without AM/PM.
            ' Any other culture gets only the 20 24-hour H and HH patterns. The numbering labels
            ' below start at index 44 or 20 to match.
            If System.Globalization.CultureInfo.CurrentCulture.Name = "en-US" Then
                ' The 12-hour forms lead: four without a marker, then the same four with " AM/PM".
                ' Letter case alone separates 12-hour from 24-hour entries, so "h" at index 0 and
                ' "H" at index 8 differ only in case. Text matching on these entries must be
                ' case-sensitive.
                .Items.Add("h")
                .Items.Add("h:00")
                .Items.Add("hh")
                .Items.Add("hh:00")
                .Items.Add("h AM/PM")
                .Items.Add("h:00 AM/PM")
                .Items.Add("hh AM/PM")
                .Items.Add("hh:00 AM/PM")
                .Items.Add("H")
                .Items.Add("H:00")
                .Items.Add("HH")
                .Items.Add("HH:00")
                ' Date-plus-hour patterns start at index 12 under en-US. There are 16 month-first
                ' 12-hour forms (12 to 27), then eight month-first 24-hour forms (28 to 35) and
                ' eight day-first 24-hour forms (36 to 43).
                .Items.Add("M/d-h")
                .Items.Add("MM/dd-h")
                .Items.Add("M/d-h:00")
                .Items.Add("MM/dd-h:00")
                .Items.Add("M/d-hh")
                .Items.Add("MM/dd-hh")
                .Items.Add("M/d-hh:00")
                .Items.Add("MM/dd-hh:00")
                .Items.Add("M/d-h AM/PM")
                .Items.Add("MM/dd-h AM/PM")
                .Items.Add("M/d-h:00 AM/PM")
                .Items.Add("MM/dd-h:00 AM/PM")
                .Items.Add("M/d-hh AM/PM")
                .Items.Add("MM/dd-hh AM/PM")
                .Items.Add("M/d-hh:00 AM/PM")
                .Items.Add("MM/dd-hh:00 AM/PM")
                .Items.Add("M/d-H")
                .Items.Add("MM/dd-H")
                .Items.Add("M/d-H:00")
                .Items.Add("MM/dd-H:00")
                .Items.Add("M/d-HH")
                .Items.Add("MM/dd-HH")
                .Items.Add("M/d-HH:00")
                .Items.Add("MM/dd-HH:00")
                .Items.Add("d/M-H")
                .Items.Add("dd/MM-H")
                .Items.Add("d/M-H:00")
                .Items.Add("dd/MM-H:00")
                .Items.Add("d/M-HH")
                .Items.Add("dd/MM-HH")
                .Items.Add("d/M-HH:00")
                .Items.Add("dd/MM-HH:00")
            Else
                ' Other cultures start directly at "H", so "H" is index 0 here but index 8 under
                ' en-US. These 20 entries are the en-US entries 8 to 11 and 28 to 43, in the same
                ' order.
                .Items.Add("H")
                .Items.Add("H:00")
                .Items.Add("HH")
                .Items.Add("HH:00")
                .Items.Add("M/d-H")
                .Items.Add("MM/dd-H")
                .Items.Add("M/d-H:00")
                .Items.Add("MM/dd-H:00")
                .Items.Add("M/d-HH")
                .Items.Add("MM/dd-HH")
                .Items.Add("M/d-HH:00")
                .Items.Add("MM/dd-HH:00")
                .Items.Add("d/M-H")
                .Items.Add("dd/MM-H")
                .Items.Add("d/M-H:00")
                .Items.Add("dd/MM-H:00")
                .Items.Add("d/M-HH")
                .Items.Add("dd/MM-HH")
                .Items.Add("d/M-HH:00")
                .Items.Add("dd/MM-HH:00")
            End If

            ' Six numbering labels follow every culture's patterns: plain, H-prefixed and
            ' Hour-prefixed, each counted from the start and from the end.
            .Items.Add("1;2;3;4; ... (From start)")
            ' The hour labels fall at indexes 44 to 49 under en-US and 20 to 25 elsewhere. The
            ' bare from-start label comes first in either case.
            .Items.Add("H1;H2;H3;H4; ... (From start)")
            .Items.Add("Hour 1;Hour 2;Hour 3;Hour 4; ... (From start)")
            .Items.Add("4;3;2;1; ... (From end)")
            .Items.Add("H4;H3;H2;H1; ... (From end)")
            .Items.Add("Hour 4;Hour 3;Hour 2;Hour 1; ... (From end)")
        End With
    End Sub
    ''' <summary>
    ''' Same per-culture lists as the Windows Forms overload: 50 entries under en-US and 26
    ''' otherwise, in matching order.
    ''' </summary>
    Public Shared Sub PopulateCBHourFormat(box As System.Windows.Controls.ComboBox)
        With box
            .Items.Clear()
            ' Same culture split as the Windows Forms overload: 44 patterns for en-US, 20 for any
            ' other culture.
            If System.Globalization.CultureInfo.CurrentCulture.Name = "en-US" Then
                .Items.Add("h")
                .Items.Add("h:00")
                .Items.Add("hh")
                .Items.Add("hh:00")
                .Items.Add("h AM/PM")
                .Items.Add("h:00 AM/PM")
                .Items.Add("hh AM/PM")
                .Items.Add("hh:00 AM/PM")
                .Items.Add("H")
                .Items.Add("H:00")
                .Items.Add("HH")
                .Items.Add("HH:00")
                .Items.Add("M/d-h")
                .Items.Add("MM/dd-h")
                .Items.Add("M/d-h:00")
                .Items.Add("MM/dd-h:00")
                .Items.Add("M/d-hh")
                .Items.Add("MM/dd-hh")
                .Items.Add("M/d-hh:00")
                .Items.Add("MM/dd-hh:00")
                .Items.Add("M/d-h AM/PM")
                .Items.Add("MM/dd-h AM/PM")
                .Items.Add("M/d-h:00 AM/PM")
                .Items.Add("MM/dd-h:00 AM/PM")
                .Items.Add("M/d-hh AM/PM")
                .Items.Add("MM/dd-hh AM/PM")
                .Items.Add("M/d-hh:00 AM/PM")
                .Items.Add("MM/dd-hh:00 AM/PM")
                .Items.Add("M/d-H")
                .Items.Add("MM/dd-H")
                .Items.Add("M/d-H:00")
                .Items.Add("MM/dd-H:00")
                .Items.Add("M/d-HH")
                .Items.Add("MM/dd-HH")
                .Items.Add("M/d-HH:00")
                .Items.Add("MM/dd-HH:00")
                .Items.Add("d/M-H")
                .Items.Add("dd/MM-H")
                .Items.Add("d/M-H:00")
                .Items.Add("dd/MM-H:00")
                .Items.Add("d/M-HH")
                .Items.Add("dd/MM-HH")
                .Items.Add("d/M-HH:00")
                .Items.Add("dd/MM-HH:00")
            Else
                ' The non-en-US block: 20 24-hour entries, matching the Windows Forms overload one
                ' for one.
                .Items.Add("H")
                .Items.Add("H:00")
                .Items.Add("HH")
                .Items.Add("HH:00")
                .Items.Add("M/d-H")
                .Items.Add("MM/dd-H")
                .Items.Add("M/d-H:00")
                .Items.Add("MM/dd-H:00")
                .Items.Add("M/d-HH")
                .Items.Add("MM/dd-HH")
                .Items.Add("M/d-HH:00")
                .Items.Add("MM/dd-HH:00")
                .Items.Add("d/M-H")
                .Items.Add("dd/MM-H")
                .Items.Add("d/M-H:00")
                .Items.Add("dd/MM-H:00")
                .Items.Add("d/M-HH")
                .Items.Add("dd/MM-HH")
                .Items.Add("d/M-HH:00")
                .Items.Add("dd/MM-HH:00")
            End If

            ' As in the Windows Forms overload, the labels sit at indexes 44 to 49 under en-US and
            ' 20 to 25 otherwise.
            .Items.Add("1;2;3;4; ... (From start)")
            .Items.Add("H1;H2;H3;H4; ... (From start)")
            .Items.Add("Hour 1;Hour 2;Hour 3;Hour 4; ... (From start)")
            .Items.Add("4;3;2;1; ... (From end)")
            .Items.Add("H4;H3;H2;H1; ... (From end)")
            .Items.Add("Hour 4;Hour 3;Hour 2;Hour 1; ... (From end)")
        End With
    End Sub
    ''' <summary>
    ''' Numbers only, with no text entries, unlike the grid-height list that shares this
    ''' boxed-Double style.
    ''' </summary>
    Public Shared Sub PopulateCBMargin(box As System.Windows.Forms.ComboBox)
        ' 0.0625 is 1/16, which a Double holds exactly. Repeated addition never drifts, and every
        ' entry is an exact sixteenth of an inch.
        Dim I As Double = 0.0625
        ' Worked run: the values go 0.0625, 0.125, 0.1875 and so on. Index k holds (k + 1)/16, so
        ' 1.0 sits at index 15, 2.0 at index 31 and 4.0 at index 63.
        With box
            .Items.Clear()
            ' The test comes after the add, so 4.0 is added and the loop stops at 4.0625. That
            ' gives 64 entries, 0.0625 through 4.0. They are boxed Doubles, so SelectedItem
            ' returns a Double, not text.
            Do
                ' Add boxes the current value of I. Double is a value type, so the later
                ' increments leave entries already added unchanged.
                .Items.Add(I)
                I += 0.0625
            Loop Until I > 4
        End With
    End Sub
    ''' <summary>
    ''' WPF twin. Boxed Doubles go into the ItemCollection, so SelectedItem again yields a Double,
    ''' not text, with 1.0 at index 15.
    ''' </summary>
    Public Shared Sub PopulateCBMargin(box As System.Windows.Controls.ComboBox)
        ' Same 64 sixteenth-inch steps as the Windows Forms overload, 0.0625 through 4.0, stored
        ' as Double.
        Dim I As Double = 0.0625
        With box
            .Items.Clear()
            Do
                .Items.Add(I)
                I += 0.0625
            Loop Until I > 4
        End With
    End Sub
    ''' <summary>
    ''' A mixed list: three strings for page-relative heights, then absolute heights in inches as
    ''' Doubles rounded to tenths.
    ''' </summary>
    Public Shared Sub PopulateCBGridHeight(box As System.Windows.Forms.ComboBox)
        ' The start is 2.0 inches. Slide height comes in points, at 72 points to the inch. A
        ' 540-point slide gives a bound of 7.5, so the numbers run 2.0 through 7.5: 56 entries
        ' after the three text entries.
        Dim I As Double = 2.0
        ' Worked end: a 720-point slide gives a bound of 10.0, so the numbers run 2.0 to 10.0,
        ' which is 81 numbers and 84 items in all. If the bound is below 2.0, the body still runs
        ' once and 2.0 is the only number.
        With box
            .Items.Clear()
            ' The three text entries come first. Indexes 0 to 2 hold strings and every later index
            ' holds a Double, so callers must check the item type before converting.
            .Items.Add("Page height")
            .Items.Add("Page height minus 1 inch")
            .Items.Add("Page height minus 1/2 inch")
            ' The end test reads ActivePresentation.PageSetup.SlideHeight through interop on every
            ' pass. A presentation must be open and active when this runs.
            Do
                .Items.Add(I)
                I += 0.1
                ' 0.1 has no exact Double form, so adding it repeatedly drifts. Rounding to one
                ' decimal after each step keeps the entries tidy and keeps the end test exact
                ' against the slide height.
                I = Math.Round(I, 1)
            Loop Until I > (Globals.PresentationPro.PPTApp.ActivePresentation.PageSetup.SlideHeight / 72)
        End With
    End Sub
    ''' <summary>
    ''' The WPF overload starts its numbers at 0.1, not 2.0, so the same slide gives a longer list
    ''' here. A 720-point slide yields 100 numbers, and index 3 holds 0.1.
    ''' </summary>
    Public Shared Sub PopulateCBGridHeight(box As System.Windows.Controls.ComboBox)
        ' The start is 0.1 inch. A 540-point slide (7.5 inches) gives numbers 0.1 through 7.5: 75
        ' entries after the three text entries.
        Dim I As Double = 0.1
        ' The bound is read through interop on every pass. For a 540-point slide the test reaches
        ' ActivePresentation 75 times, once after each added number.
        With box
            .Items.Clear()
            ' The same three strings at indexes 0 to 2 as the Windows Forms overload, so text
            ' checks on these entries work the same in both UIs.
            .Items.Add("Page height")
            .Items.Add("Page height minus 1 inch")
            .Items.Add("Page height minus 1/2 inch")
            ' The body runs once before the test, so 0.1 is added even if the slide height is
            ' below it.
            Do
                ' Each value here is a rounded tenth plus 0.1. Its nearest tenth is never a tie,
                ' so Math.Round always snaps it to the intended value, for example
                ' 0.30000000000000004 to 0.3.
                .Items.Add(I)
                I += 0.1
                ' Without this rounding, 0.1 + 0.1 + 0.1 gives 0.30000000000000004 rather than
                ' 0.3, and that long value would show in the list and be read back.
                I = Math.Round(I, 1)
            Loop Until I > (Globals.PresentationPro.PPTApp.ActivePresentation.PageSetup.SlideHeight / 72)
        End With
    End Sub

    ''' <summary>
    ''' Lists every legend type except Timeline, in LegendTypesArray order. ToLower runs under the
    ''' current culture.
    ''' </summary>
    Public Shared Sub PopulateCBTaskType(box As System.Windows.Forms.ComboBox)
        ' n runs from 0 to UBound, so each element of LegendTypesArray is visited once, in array
        ' order. UBound of a zero-length array is -1, so an empty array adds nothing. UBound of
        ' Nothing throws an ArgumentNullException.
        Dim n As Integer
        With box
            .Items.Clear()
            For n = 0 To UBound(LegendDefaultSettings.LegendTypesArray)
                ' The lowered text must equal "timeline" exactly, so a name such as "Timeline 2"
                ' is still listed. A name that appears twice in the array is added twice.
                If LegendDefaultSettings.LegendTypesArray(n).ToLower <> "timeline" Then
                    .Items.Add(LegendDefaultSettings.LegendTypesArray(n))
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Same as the Windows Forms overload: every legend type except Timeline.
    ''' </summary>
    Public Shared Sub PopulateCBTaskType(box As System.Windows.Controls.ComboBox)
        Dim n As Integer
        With box
            .Items.Clear()
            For n = 0 To UBound(LegendDefaultSettings.LegendTypesArray)
                ' Because ToLower follows the current culture, an all-caps "TIMELINE" lowers with
                ' dotless i under tr-TR. It then fails this equality and is listed, while
                ' "Timeline" with its lowercase i's is left out under any culture.
                If LegendDefaultSettings.LegendTypesArray(n).ToLower <> "timeline" Then
                    .Items.Add(LegendDefaultSettings.LegendTypesArray(n))
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Fixed order: Auto 0, Center 1, Top 2, Bottom 3, Left 4, Right 5. The vertical choices come
    ''' before the horizontal ones.
    ''' </summary>
    Public Shared Sub PopulateCBTextAlignment(box As System.Windows.Forms.ComboBox)
        'PopulateTextAlignmentComboBox
        With box
            .Items.Clear()
            .Items.Add("Auto")
            .Items.Add("Center")
            .Items.Add("Top")
            .Items.Add("Bottom")
            .Items.Add("Left")
            .Items.Add("Right")
        End With
    End Sub
    ''' <summary>
    ''' Same six strings in the same order as the Windows Forms overload, so the index map is
    ''' identical.
    ''' </summary>
    Public Shared Sub PopulateCBTextAlignment(box As System.Windows.Controls.ComboBox)
        'PopulateTextAlignmentComboBox
        With box
            .Items.Clear()
            .Items.Add("Auto")
            .Items.Add("Center")
            .Items.Add("Top")
            .Items.Add("Bottom")
            .Items.Add("Left")
            .Items.Add("Right")
        End With
    End Sub
    ''' <summary>
    ''' "None" comes ahead of the same six entries as PopulateCBTextAlignment, so each shared entry
    ''' sits one index later here.
    ''' </summary>
    Public Shared Sub PopulatePctCompleteTextAlignment(box As System.Windows.Forms.ComboBox)
        'Populate
        With box
            ' Index map: None 0, Auto 1, Center 2, Top 3, Bottom 4, Left 5, Right 6. An index from
            ' PopulateCBTextAlignment needs 1 added to name the same entry here, so Center moves
            ' from 1 to 2.
            .Items.Clear()
            .Items.Add("None")
            .Items.Add("Auto")
            .Items.Add("Center")
            .Items.Add("Top")
            .Items.Add("Bottom")
            .Items.Add("Left")
            .Items.Add("Right")
        End With
    End Sub
    ''' <summary>
    ''' WPF twin of the seven-entry list, with None at index 0 and Right at index 6.
    ''' </summary>
    Public Shared Sub PopulatePctCompleteTextAlignment(box As System.Windows.Controls.ComboBox)
        'Populate
        With box
            .Items.Clear()
            .Items.Add("None")
            .Items.Add("Auto")
            .Items.Add("Center")
            .Items.Add("Top")
            .Items.Add("Bottom")
            .Items.Add("Left")
            .Items.Add("Right")
        End With
    End Sub
    Public Shared Sub PopulateCBLineStyle(box As System.Windows.Forms.ComboBox)
        'PopulateLineStyleComboBox
        With box
            ' Three entries: Solid 0, Dashed 1, Dotted 2. The WPF overload uses the same order.
            .Items.Clear()
            .Items.Add("Solid")
            .Items.Add("Dashed")
            .Items.Add("Dotted")
        End With
    End Sub
    Public Shared Sub PopulateCBLineStyle(box As System.Windows.Controls.ComboBox)
        'PopulateLineStyleComboBox
        With box
            .Items.Clear()
            .Items.Add("Solid")
            .Items.Add("Dashed")
            .Items.Add("Dotted")
        End With
    End Sub
    ''' <summary>
    ''' Date-only patterns, with no hour entries and no numbering labels.
    ''' </summary>
    Public Shared Sub PopulateDateFormatShort(box As System.Windows.Forms.ComboBox)
        ' Unlike PopulateCBDayFormat, this list has no bare "d" or "dd" entries and no numbering
        ' labels. It does add month-and-year patterns without a day. There are 88 entries under
        ' every culture.
        With box
            .Items.Clear()
            ' Day-and-month patterns without a year come first, at indexes 0 to 17. Their order
            ' matches indexes 2 to 19 of PopulateCBDayFormat.
            .Items.Add("M-d")
            .Items.Add("MM-d")
            .Items.Add("MMM-d")
            .Items.Add("M/d")
            .Items.Add("MM/d")
            .Items.Add("MMM/d")
            .Items.Add("d-M")
            .Items.Add("d-MM")
            .Items.Add("d-MMM")
            .Items.Add("dd-M")
            .Items.Add("dd-MM")
            .Items.Add("dd-MMM")
            .Items.Add("d/M")
            .Items.Add("d/MM")
            .Items.Add("d/MMM")
            .Items.Add("dd/M")
            .Items.Add("dd/MM")
            .Items.Add("dd/MMM")
            ' There are 24 month-and-year entries at indexes 18 to 41: month-first with a slash,
            ' then a dash, then year-first with a slash, then a dash. Only the M, MM and MMM forms
            ' appear. The slash comes before the dash here, while PopulateCBMonthFormat puts the
            ' dash first.
            .Items.Add("M/yy")
            .Items.Add("MM/yy")
            .Items.Add("MMM/yy")
            .Items.Add("M/yyyy")
            .Items.Add("MM/yyyy")
            .Items.Add("MMM/yyyy")
            .Items.Add("M-yy")
            .Items.Add("MM-yy")
            .Items.Add("MMM-yy")
            .Items.Add("M-yyyy")
            .Items.Add("MM-yyyy")
            .Items.Add("MMM-yyyy")
            .Items.Add("yy/M")
            .Items.Add("yy/MM")
            .Items.Add("yy/MMM")
            .Items.Add("yyyy/M")
            .Items.Add("yyyy/MM")
            .Items.Add("yyyy/MMM")
            .Items.Add("yy-M")
            .Items.Add("yy-MM")
            .Items.Add("yy-MMM")
            .Items.Add("yyyy-M")
            .Items.Add("yyyy-MM")
            .Items.Add("yyyy-MMM")
            ' Full dates run from index 42 to 87. They are the same 46 patterns, in the same
            ' order, as indexes 20 to 65 of PopulateCBDayFormat.
            .Items.Add("M-d-yy")
            .Items.Add("M-dd-yy")
            .Items.Add("MM-d-yy")
            .Items.Add("MM-dd-yy")
            .Items.Add("M-d-yyyy")
            .Items.Add("M-dd-yyyy")
            .Items.Add("MM-d-yyyy")
            .Items.Add("MM-dd-yyyy")
            .Items.Add("M/d/yy")
            .Items.Add("M/dd/yy")
            .Items.Add("MM/d/yy")
            .Items.Add("MM/dd/yy")
            .Items.Add("M/d/yyyy")
            .Items.Add("M/dd/yyyy")
            .Items.Add("MM/d/yyyy")
            .Items.Add("d-M-yy")
            .Items.Add("dd-M-yy")
            .Items.Add("d-MM-yy")
            .Items.Add("dd-MM-yy")
            .Items.Add("d-M-yyyy")
            .Items.Add("dd-M-yyyy")
            .Items.Add("d-MM-yyyy")
            .Items.Add("dd-MM-yyyy")
            .Items.Add("d/M/yy")
            .Items.Add("dd/M/yy")
            .Items.Add("d/MM/yy")
            .Items.Add("dd/MM/yy")
            .Items.Add("d/M/yyyy")
            .Items.Add("dd/M/yyyy")
            .Items.Add("d/MM/yyyy")
            .Items.Add("yy-M-d")
            .Items.Add("yy-M-dd")
            .Items.Add("yy-MM-d")
            .Items.Add("yy-MM-dd")
            .Items.Add("yyyy-M-d")
            .Items.Add("yyyy-M-dd")
            .Items.Add("yyyy-MM-d")
            .Items.Add("yyyy-MM-dd")
            .Items.Add("yy/M/d")
            .Items.Add("yy/M/dd")
            .Items.Add("yy/MM/d")
            .Items.Add("yy/MM/dd")
            .Items.Add("yyyy/M/d")
            .Items.Add("yyyy/M/dd")
            .Items.Add("yyyy/MM/d")
            .Items.Add("yyyy/MM/dd")
        End With
    End Sub
    ''' <summary>
    ''' Same 88 entries as the Windows Forms overload, with the month-and-year block again at
    ''' indexes 18 to 41.
    ''' </summary>
    Public Shared Sub PopulateDateFormatShort(box As System.Windows.Controls.ComboBox)
        With box
            .Items.Clear()
            .Items.Add("M-d")
            .Items.Add("MM-d")
            .Items.Add("MMM-d")
            .Items.Add("M/d")
            .Items.Add("MM/d")
            .Items.Add("MMM/d")
            .Items.Add("d-M")
            .Items.Add("d-MM")
            .Items.Add("d-MMM")
            .Items.Add("dd-M")
            .Items.Add("dd-MM")
            .Items.Add("dd-MMM")
            .Items.Add("d/M")
            .Items.Add("d/MM")
            .Items.Add("d/MMM")
            .Items.Add("dd/M")
            .Items.Add("dd/MM")
            .Items.Add("dd/MMM")
            .Items.Add("M/yy")
            .Items.Add("MM/yy")
            .Items.Add("MMM/yy")
            .Items.Add("M/yyyy")
            .Items.Add("MM/yyyy")
            .Items.Add("MMM/yyyy")
            .Items.Add("M-yy")
            .Items.Add("MM-yy")
            .Items.Add("MMM-yy")
            .Items.Add("M-yyyy")
            .Items.Add("MM-yyyy")
            .Items.Add("MMM-yyyy")
            .Items.Add("yy/M")
            .Items.Add("yy/MM")
            .Items.Add("yy/MMM")
            .Items.Add("yyyy/M")
            .Items.Add("yyyy/MM")
            .Items.Add("yyyy/MMM")
            .Items.Add("yy-M")
            .Items.Add("yy-MM")
            .Items.Add("yy-MMM")
            .Items.Add("yyyy-M")
            .Items.Add("yyyy-MM")
            .Items.Add("yyyy-MMM")
            .Items.Add("M-d-yy")
            .Items.Add("M-dd-yy")
            .Items.Add("MM-d-yy")
            .Items.Add("MM-dd-yy")
            .Items.Add("M-d-yyyy")
            .Items.Add("M-dd-yyyy")
            .Items.Add("MM-d-yyyy")
            .Items.Add("MM-dd-yyyy")
            .Items.Add("M/d/yy")
            .Items.Add("M/dd/yy")
            .Items.Add("MM/d/yy")
            .Items.Add("MM/dd/yy")
            .Items.Add("M/d/yyyy")
            .Items.Add("M/dd/yyyy")
            .Items.Add("MM/d/yyyy")
            .Items.Add("d-M-yy")
            .Items.Add("dd-M-yy")
            .Items.Add("d-MM-yy")
            .Items.Add("dd-MM-yy")
            .Items.Add("d-M-yyyy")
            .Items.Add("dd-M-yyyy")
            .Items.Add("d-MM-yyyy")
            .Items.Add("dd-MM-yyyy")
            .Items.Add("d/M/yy")
            .Items.Add("dd/M/yy")
            .Items.Add("d/MM/yy")
            .Items.Add("dd/MM/yy")
            .Items.Add("d/M/yyyy")
            .Items.Add("dd/M/yyyy")
            .Items.Add("d/MM/yyyy")
            .Items.Add("yy-M-d")
            .Items.Add("yy-M-dd")
            .Items.Add("yy-MM-d")
            .Items.Add("yy-MM-dd")
            .Items.Add("yyyy-M-d")
            .Items.Add("yyyy-M-dd")
            .Items.Add("yyyy-MM-d")
            .Items.Add("yyyy-MM-dd")
            .Items.Add("yy/M/d")
            .Items.Add("yy/M/dd")
            .Items.Add("yy/MM/d")
            .Items.Add("yy/MM/dd")
            .Items.Add("yyyy/M/d")
            .Items.Add("yyyy/M/dd")
            .Items.Add("yyyy/MM/d")
            .Items.Add("yyyy/MM/dd")
        End With

    End Sub
    ''' <summary>
    ''' Day patterns come first. Day-and-hour patterns follow, and their number depends on the
    ''' culture.
    ''' </summary>
    Public Shared Sub PopulateDateFormatDaily(box As System.Windows.Forms.ComboBox)
        ' Totals: 96 entries under en-US and 80 under other cultures. The difference is the
        ' 16-entry 12-hour block.
        With box
            .Items.Clear()
            ' Indexes 0 to 63 are the PopulateDateFormatShort list without its month-and-year
            ' block: 18 day-and-month patterns, then 46 full dates. These 64 entries are fixed
            ' under every culture.
            .Items.Add("M-d")
            .Items.Add("MM-d")
            .Items.Add("MMM-d")
            .Items.Add("M/d")
            .Items.Add("MM/d")
            .Items.Add("MMM/d")
            .Items.Add("d-M")
            .Items.Add("d-MM")
            .Items.Add("d-MMM")
            .Items.Add("dd-M")
            .Items.Add("dd-MM")
            .Items.Add("dd-MMM")
            .Items.Add("d/M")
            .Items.Add("d/MM")
            .Items.Add("d/MMM")
            .Items.Add("dd/M")
            .Items.Add("dd/MM")
            .Items.Add("dd/MMM")
            .Items.Add("M-d-yy")
            .Items.Add("M-dd-yy")
            .Items.Add("MM-d-yy")
            .Items.Add("MM-dd-yy")
            .Items.Add("M-d-yyyy")
            .Items.Add("M-dd-yyyy")
            .Items.Add("MM-d-yyyy")
            .Items.Add("MM-dd-yyyy")
            .Items.Add("M/d/yy")
            .Items.Add("M/dd/yy")
            .Items.Add("MM/d/yy")
            .Items.Add("MM/dd/yy")
            .Items.Add("M/d/yyyy")
            .Items.Add("M/dd/yyyy")
            .Items.Add("MM/d/yyyy")
            .Items.Add("d-M-yy")
            .Items.Add("dd-M-yy")
            .Items.Add("d-MM-yy")
            .Items.Add("dd-MM-yy")
            .Items.Add("d-M-yyyy")
            .Items.Add("dd-M-yyyy")
            .Items.Add("d-MM-yyyy")
            .Items.Add("dd-MM-yyyy")
            .Items.Add("d/M/yy")
            .Items.Add("dd/M/yy")
            .Items.Add("d/MM/yy")
            .Items.Add("dd/MM/yy")
            .Items.Add("d/M/yyyy")
            .Items.Add("dd/M/yyyy")
            .Items.Add("d/MM/yyyy")
            .Items.Add("yy-M-d")
            .Items.Add("yy-M-dd")
            .Items.Add("yy-MM-d")
            .Items.Add("yy-MM-dd")
            .Items.Add("yyyy-M-d")
            .Items.Add("yyyy-M-dd")
            .Items.Add("yyyy-MM-d")
            .Items.Add("yyyy-MM-dd")
            .Items.Add("yy/M/d")
            .Items.Add("yy/M/dd")
            .Items.Add("yy/MM/d")
            .Items.Add("yy/MM/dd")
            .Items.Add("yyyy/M/d")
            .Items.Add("yyyy/M/dd")
            .Items.Add("yyyy/MM/d")
            .Items.Add("yyyy/MM/dd")
            ' Only en-US gets these 16 12-hour day-and-hour patterns. They sit mid-list, so every
            ' later entry moves by 16 between cultures.
            If System.Globalization.CultureInfo.CurrentCulture.Name = "en-US" Then
                .Items.Add("M/d-h")
                .Items.Add("MM/dd-h")
                .Items.Add("M/d-h:00")
                .Items.Add("MM/dd-h:00")
                .Items.Add("M/d-hh")
                .Items.Add("MM/dd-hh")
                .Items.Add("M/d-hh:00")
                .Items.Add("MM/dd-hh:00")
                .Items.Add("M/d-h AM/PM")
                .Items.Add("MM/dd-h AM/PM")
                .Items.Add("M/d-h:00 AM/PM")
                .Items.Add("MM/dd-h:00 AM/PM")
                .Items.Add("M/d-hh AM/PM")
                .Items.Add("MM/dd-hh AM/PM")
                .Items.Add("M/d-hh:00 AM/PM")
                .Items.Add("MM/dd-hh:00 AM/PM")
            End If
            ' The 24-hour day-and-hour patterns end the list. They sit at indexes 80 to 95 under
            ' en-US and 64 to 79 elsewhere.
            .Items.Add("M/d-H")
            .Items.Add("MM/dd-H")
            .Items.Add("M/d-H:00")
            .Items.Add("MM/dd-H:00")
            .Items.Add("M/d-HH")
            .Items.Add("MM/dd-HH")
            .Items.Add("M/d-HH:00")
            .Items.Add("MM/dd-HH:00")
            .Items.Add("d/M-H")
            .Items.Add("dd/MM-H")
            .Items.Add("d/M-H:00")
            .Items.Add("dd/MM-H:00")
            .Items.Add("d/M-HH")
            .Items.Add("dd/MM-HH")
            .Items.Add("d/M-HH:00")
            .Items.Add("dd/MM-HH:00")
        End With

    End Sub
    ''' <summary>
    ''' Same 96 or 80 entries as the Windows Forms overload, chosen by the same culture test.
    ''' </summary>
    Public Shared Sub PopulateDateFormatDaily(box As System.Windows.Controls.ComboBox)
        With box
            .Items.Clear()
            .Items.Add("M-d")
            .Items.Add("MM-d")
            .Items.Add("MMM-d")
            .Items.Add("M/d")
            .Items.Add("MM/d")
            .Items.Add("MMM/d")
            .Items.Add("d-M")
            .Items.Add("d-MM")
            .Items.Add("d-MMM")
            .Items.Add("dd-M")
            .Items.Add("dd-MM")
            .Items.Add("dd-MMM")
            .Items.Add("d/M")
            .Items.Add("d/MM")
            .Items.Add("d/MMM")
            .Items.Add("dd/M")
            .Items.Add("dd/MM")
            .Items.Add("dd/MMM")
            .Items.Add("M-d-yy")
            .Items.Add("M-dd-yy")
            .Items.Add("MM-d-yy")
            .Items.Add("MM-dd-yy")
            .Items.Add("M-d-yyyy")
            .Items.Add("M-dd-yyyy")
            .Items.Add("MM-d-yyyy")
            .Items.Add("MM-dd-yyyy")
            .Items.Add("M/d/yy")
            .Items.Add("M/dd/yy")
            .Items.Add("MM/d/yy")
            .Items.Add("MM/dd/yy")
            .Items.Add("M/d/yyyy")
            .Items.Add("M/dd/yyyy")
            .Items.Add("MM/d/yyyy")
            .Items.Add("d-M-yy")
            .Items.Add("dd-M-yy")
            .Items.Add("d-MM-yy")
            .Items.Add("dd-MM-yy")
            .Items.Add("d-M-yyyy")
            .Items.Add("dd-M-yyyy")
            .Items.Add("d-MM-yyyy")
            .Items.Add("dd-MM-yyyy")
            .Items.Add("d/M/yy")
            .Items.Add("dd/M/yy")
            .Items.Add("d/MM/yy")
            .Items.Add("dd/MM/yy")
            .Items.Add("d/M/yyyy")
            .Items.Add("dd/M/yyyy")
            .Items.Add("d/MM/yyyy")
            .Items.Add("yy-M-d")
            .Items.Add("yy-M-dd")
            .Items.Add("yy-MM-d")
            .Items.Add("yy-MM-dd")
            .Items.Add("yyyy-M-d")
            .Items.Add("yyyy-M-dd")
            .Items.Add("yyyy-MM-d")
            .Items.Add("yyyy-MM-dd")
            .Items.Add("yy/M/d")
            .Items.Add("yy/M/dd")
            .Items.Add("yy/MM/d")
            .Items.Add("yy/MM/dd")
            .Items.Add("yyyy/M/d")
            .Items.Add("yyyy/M/dd")
            .Items.Add("yyyy/MM/d")
            .Items.Add("yyyy/MM/dd")
            ' Same en-US-only block of 16 12-hour patterns. The 24-hour entries after it shift by
            ' 16 between cultures.
            If System.Globalization.CultureInfo.CurrentCulture.Name = "en-US" Then
                .Items.Add("M/d-h")
                .Items.Add("MM/dd-h")
                .Items.Add("M/d-h:00")
                .Items.Add("MM/dd-h:00")
                .Items.Add("M/d-hh")
                .Items.Add("MM/dd-hh")
                .Items.Add("M/d-hh:00")
                .Items.Add("MM/dd-hh:00")
                .Items.Add("M/d-h AM/PM")
                .Items.Add("MM/dd-h AM/PM")
                .Items.Add("M/d-h:00 AM/PM")
                .Items.Add("MM/dd-h:00 AM/PM")
                .Items.Add("M/d-hh AM/PM")
                .Items.Add("MM/dd-hh AM/PM")
                .Items.Add("M/d-hh:00 AM/PM")
                .Items.Add("MM/dd-hh:00 AM/PM")
            End If
            ' As in the Windows Forms overload, these 16 entries fall at indexes 80 to 95 under
            ' en-US and 64 to 79 elsewhere.
            .Items.Add("M/d-H")
            .Items.Add("MM/dd-H")
            .Items.Add("M/d-H:00")
            .Items.Add("MM/dd-H:00")
            .Items.Add("M/d-HH")
            .Items.Add("MM/dd-HH")
            .Items.Add("M/d-HH:00")
            .Items.Add("MM/dd-HH:00")
            .Items.Add("d/M-H")
            .Items.Add("dd/MM-H")
            .Items.Add("d/M-H:00")
            .Items.Add("dd/MM-H:00")
            .Items.Add("d/M-HH")
            .Items.Add("dd/MM-HH")
            .Items.Add("d/M-HH:00")
            .Items.Add("dd/MM-HH:00")
        End With

    End Sub
    Public Shared Sub PopulateDateFormatHourly(box As System.Windows.Forms.ComboBox)
        ' This list has the same patterns, in the same order, as the pattern part of
        ' PopulateCBHourFormat, but it has no numbering labels. It is built from shared 24-hour
        ' blocks with two en-US inserts.
        With box
            .Items.Clear()
            ' en-US gets the eight 12-hour hour patterns ahead of the 24-hour ones. Other cultures
            ' start the list at H.
            If System.Globalization.CultureInfo.CurrentCulture.Name = "en-US" Then
                .Items.Add("h")
                .Items.Add("h:00")
                .Items.Add("hh")
                .Items.Add("hh:00")
                .Items.Add("h AM/PM")
                .Items.Add("h:00 AM/PM")
                .Items.Add("hh AM/PM")
                .Items.Add("hh:00 AM/PM")
            End If
            ' "H" is index 8 under en-US and index 0 otherwise, because the first en-US block
            ' comes before it.
            .Items.Add("H")
            .Items.Add("H:00")
            .Items.Add("HH")
            .Items.Add("HH:00")
            ' The culture is checked a second time here. Together the two checks add 24 entries
            ' for en-US, 44 in all against 20 elsewhere.
            If System.Globalization.CultureInfo.CurrentCulture.Name = "en-US" Then
                .Items.Add("M/d-h")
                .Items.Add("MM/dd-h")
                .Items.Add("M/d-h:00")
                .Items.Add("MM/dd-h:00")
                .Items.Add("M/d-hh")
                .Items.Add("MM/dd-hh")
                .Items.Add("M/d-hh:00")
                .Items.Add("MM/dd-hh:00")
                .Items.Add("M/d-h AM/PM")
                .Items.Add("MM/dd-h AM/PM")
                .Items.Add("M/d-h:00 AM/PM")
                .Items.Add("MM/dd-h:00 AM/PM")
                .Items.Add("M/d-hh AM/PM")
                .Items.Add("MM/dd-hh AM/PM")
                .Items.Add("M/d-hh:00 AM/PM")
                .Items.Add("MM/dd-hh:00 AM/PM")
            End If
            ' These 16 24-hour entries end the list, at indexes 28 to 43 under en-US and 4 to 19
            ' elsewhere.
            .Items.Add("M/d-H")
            .Items.Add("MM/dd-H")
            .Items.Add("M/d-H:00")
            .Items.Add("MM/dd-H:00")
            .Items.Add("M/d-HH")
            .Items.Add("MM/dd-HH")
            .Items.Add("M/d-HH:00")
            .Items.Add("MM/dd-HH:00")
            .Items.Add("d/M-H")
            .Items.Add("dd/MM-H")
            .Items.Add("d/M-H:00")
            .Items.Add("dd/MM-H:00")
            .Items.Add("d/M-HH")
            .Items.Add("dd/MM-HH")
            .Items.Add("d/M-HH:00")
            .Items.Add("dd/MM-HH:00")
        End With
    End Sub
    Public Shared Sub PopulateDateFormatHourly(box As System.Windows.Controls.ComboBox)
        ' Same two culture checks as the Windows Forms overload, so the same culture gives the
        ' same entries in the same order.
        With box
            .Items.Clear()
            ' Same split as the Windows Forms overload. The first en-US block adds eight 12-hour
            ' hour patterns.
            If System.Globalization.CultureInfo.CurrentCulture.Name = "en-US" Then
                .Items.Add("h")
                .Items.Add("h:00")
                .Items.Add("hh")
                .Items.Add("hh:00")
                .Items.Add("h AM/PM")
                .Items.Add("h:00 AM/PM")
                .Items.Add("hh AM/PM")
                .Items.Add("hh:00 AM/PM")
            End If
            ' "H" to "HH:00" fill indexes 8 to 11 under en-US and 0 to 3 elsewhere.
            .Items.Add("H")
            .Items.Add("H:00")
            .Items.Add("HH")
            .Items.Add("HH:00")
            ' The second en-US block adds 16 day-and-hour patterns, for 44 entries against 20 in
            ' other cultures.
            If System.Globalization.CultureInfo.CurrentCulture.Name = "en-US" Then
                .Items.Add("M/d-h")
                .Items.Add("MM/dd-h")
                .Items.Add("M/d-h:00")
                .Items.Add("MM/dd-h:00")
                .Items.Add("M/d-hh")
                .Items.Add("MM/dd-hh")
                .Items.Add("M/d-hh:00")
                .Items.Add("MM/dd-hh:00")
                .Items.Add("M/d-h AM/PM")
                .Items.Add("MM/dd-h AM/PM")
                .Items.Add("M/d-h:00 AM/PM")
                .Items.Add("MM/dd-h:00 AM/PM")
                .Items.Add("M/d-hh AM/PM")
                .Items.Add("MM/dd-hh AM/PM")
                .Items.Add("M/d-hh:00 AM/PM")
                .Items.Add("MM/dd-hh:00 AM/PM")
            End If
            ' These final 16 entries take indexes 28 to 43 under en-US or 4 to 19 otherwise.
            .Items.Add("M/d-H")
            .Items.Add("MM/dd-H")
            .Items.Add("M/d-H:00")
            .Items.Add("MM/dd-H:00")
            .Items.Add("M/d-HH")
            .Items.Add("MM/dd-HH")
            .Items.Add("M/d-HH:00")
            .Items.Add("MM/dd-HH:00")
            .Items.Add("d/M-H")
            .Items.Add("dd/MM-H")
            .Items.Add("d/M-H:00")
            .Items.Add("dd/MM-H:00")
            .Items.Add("d/M-HH")
            .Items.Add("dd/MM-HH")
            .Items.Add("d/M-HH:00")
            .Items.Add("dd/MM-HH:00")
        End With
    End Sub
    ''' <summary>
    ''' 33 sizes from 4 to 36. The loop counts 0 to 32 and adds 4. Items are Integers, not text.
    ''' </summary>
    Public Shared Sub PopulateCBFontSize(box As System.Windows.Forms.ComboBox)
        ' i is an Integer, so i + 4 is an Integer too. Index k holds k + 4; for example, index 8
        ' holds 12 and index 32 holds 36.
        Dim i As Integer

        box.Items.Clear()
        For i = 0 To 32
            box.Items.Add(i + 4)
        Next
    End Sub

    ''' <summary>
    ''' Same 33 Integer sizes, 4 to 36.
    ''' </summary>
    Public Shared Sub PopulateCBFontSize(box As System.Windows.Controls.ComboBox)
        ' Index k again holds the Integer k + 4, so a size read back needs no parsing from text.
        Dim i As Integer

        box.Items.Clear()
        For i = 0 To 32
            box.Items.Add(i + 4)
        Next
    End Sub

    Public Shared Sub PopulateCBProgressBarPosition(box As System.Windows.Forms.ComboBox)
        'Populate the combo box
        With box
            ' Three strings: "Middle of the task" 0, "Top of the task" 1, "Same height as the
            ' task" 2.
            .Items.Clear()
            .Items.Add("Middle of the task")
            .Items.Add("Top of the task")
            .Items.Add("Same height as the task")
        End With
    End Sub
    Public Shared Sub PopulateCBProgressBarPosition(box As System.Windows.Controls.ComboBox)
        'Populate the combo box
        With box
            .Items.Clear()
            .Items.Add("Middle of the task")
            .Items.Add("Top of the task")
            .Items.Add("Same height as the task")
        End With
    End Sub
    Public Shared Sub PopulateCBRefTaskShapeStyle(box As System.Windows.Forms.ComboBox)
        With box
            ' Rectangle 0 and Rounded Rectangle 1, the same text at the same indexes as the first
            ' two entries of PopulateAllShapeStyles.
            .Items.Clear()
            .Items.Add("Rectangle")
            .Items.Add("Rounded Rectangle")
        End With
    End Sub
    Public Shared Sub PopulateCBRefTaskShapeStyle(box As System.Windows.Controls.ComboBox)
        With box
            .Items.Clear()
            .Items.Add("Rectangle")
            .Items.Add("Rounded Rectangle")
        End With
    End Sub
    Public Shared Sub PopulateCBRefMSShapeStyle(box As System.Windows.Forms.ComboBox)
        'this is for milestone's.
        With box
            ' Seven milestone shapes, in the same order as indexes 9 to 15 of
            ' PopulateAllShapeStyles, so index k here matches index k + 9 there. Index 4 here
            ' reads "Circle", not the longer text used there.
            .Items.Clear()
            .Items.Add("Diamond")
            .Items.Add("Star")
            .Items.Add("Up Triangle")
            .Items.Add("Down Triangle")
            .Items.Add("Circle")
            .Items.Add("Up Arrow")
            .Items.Add("Down Arrow")
        End With
    End Sub
    Public Shared Sub PopulateCBRefMSShapeStyle(box As System.Windows.Controls.ComboBox)
        'this is for milestone's.
        With box
            .Items.Clear()
            .Items.Add("Diamond")
            .Items.Add("Star")
            .Items.Add("Up Triangle")
            .Items.Add("Down Triangle")
            .Items.Add("Circle")
            .Items.Add("Up Arrow")
            .Items.Add("Down Arrow")
        End With
    End Sub
    ''' <summary>
    ''' 16 entries: two plain bar shapes, seven "W/Bar" shapes, then seven milestone shapes. The
    ''' task and milestone branches of PopulateLegendShapeStyles use these same labels.
    ''' </summary>
    Public Shared Sub PopulateAllShapeStyles(box As System.Windows.Forms.ComboBox)
        With box
            ' Index map: bar shapes 0 and 1, W/Bar shapes 2 to 8, milestone shapes 9 to 15. The
            ' task branch of PopulateLegendShapeStyles holds indexes 0 to 8 of this list and the
            ' milestone branch holds 9 to 15. As a result, "Diamond" is index 9 here but index 0
            ' in a milestone-only box.
            .Items.Clear()
            .Items.Add("Rectangle")
            .Items.Add("Rounded Rectangle")
            .Items.Add("Circles W/Bar")
            .Items.Add("Diamonds W/Bar")
            .Items.Add("Up Triangles W/Bar")
            .Items.Add("Down Triangles W/Bar")
            .Items.Add("Up Arrows W/Bar")
            .Items.Add("Down Arrows W/Bar")
            .Items.Add("Stars W/Bar")
            .Items.Add("Diamond")
            .Items.Add("Star")
            .Items.Add("Up Triangle")
            .Items.Add("Down Triangle")
            .Items.Add("Circle/Oval")
            .Items.Add("Up Arrow")
            .Items.Add("Down Arrow")
        End With
    End Sub
    Public Shared Sub PopulateAllShapeStyles(box As System.Windows.Controls.ComboBox)
        With box
            ' Same 16 entries and index map as the Windows Forms overload.
            .Items.Clear()
            .Items.Add("Rectangle")
            .Items.Add("Rounded Rectangle")
            .Items.Add("Circles W/Bar")
            .Items.Add("Diamonds W/Bar")
            .Items.Add("Up Triangles W/Bar")
            .Items.Add("Down Triangles W/Bar")
            .Items.Add("Up Arrows W/Bar")
            .Items.Add("Down Arrows W/Bar")
            .Items.Add("Stars W/Bar")
            .Items.Add("Diamond")
            .Items.Add("Star")
            .Items.Add("Up Triangle")
            .Items.Add("Down Triangle")
            .Items.Add("Circle/Oval")
            .Items.Add("Up Arrow")
            .Items.Add("Down Arrow")
        End With
    End Sub
    ''' <summary>
    ''' Offers the shapes that fit the legend type. The type is lowered before matching, so case
    ''' does not matter. A Nothing LegendType fails on ToLower.
    ''' </summary>
    Public Shared Sub PopulateLegendShapeStyles(box As System.Windows.Forms.ComboBox, LegendType As String)
        With box
            ' Worked cases: "Task Complete" lowers to "task complete" and gets 9 shapes,
            ' "MILESTONE" gets 7, "Timeline" gets 1, and a name such as "Baseline" matches no Case
            ' and gets 16.
            .Items.Clear()
            ' The match is on the whole lowered string. Extra spaces or words, as in "task " or
            ' "task bar", therefore fall through to Case Else.
            Select Case LegendType.ToLower
                Case "task", "task complete", "summary", "summary complete"
                    ' Task-like types get the first nine entries of PopulateAllShapeStyles, in the
                    ' same order and at the same indexes.
                    .Items.Add("Rectangle")
                    .Items.Add("Rounded Rectangle")
                    .Items.Add("Circles W/Bar")
                    .Items.Add("Diamonds W/Bar")
                    .Items.Add("Up Triangles W/Bar")
                    .Items.Add("Down Triangles W/Bar")
                    .Items.Add("Up Arrows W/Bar")
                    .Items.Add("Down Arrows W/Bar")
                    .Items.Add("Stars W/Bar")
                Case "milestone", "milestone complete"
                    ' Milestone types get the last seven entries of PopulateAllShapeStyles,
                    ' shifted down by nine: "Diamond" is index 0 here.
                    .Items.Add("Diamond")
                    .Items.Add("Star")
                    .Items.Add("Up Triangle")
                    .Items.Add("Down Triangle")
                    ' Here the entry reads "Circle/Oval". PopulateCBRefMSShapeStyle lists
                    ' "Circle", so code that matches on text meets both spellings.
                    .Items.Add("Circle/Oval")
                    .Items.Add("Up Arrow")
                    .Items.Add("Down Arrow")
                ' A timeline legend takes only Rectangle.
                Case "timeline"
                    .Items.Add("Rectangle")
                Case Else
                    ' Any other type, including custom legend names, gets all 16 shapes.
                    ' PopulateAllShapeStyles clears the box again itself.
                    PopulateAllShapeStyles(box)
            End Select

        End With
    End Sub
    ''' <summary>
    ''' Lists shapes by legend type, matched after lowering the text. A Nothing LegendType fails on
    ''' ToLower.
    ''' </summary>
    Public Shared Sub PopulateLegendShapeStyles(box As System.Windows.Controls.ComboBox, LegendType As String)
        ' Same four branches as the Windows Forms overload. The Case Else call resolves to the WPF
        ' overload of PopulateAllShapeStyles, because box is a WPF ComboBox.
        With box
            .Items.Clear()
            Select Case LegendType.ToLower
                Case "task", "task complete", "summary", "summary complete"
                    .Items.Add("Rectangle")
                    .Items.Add("Rounded Rectangle")
                    .Items.Add("Circles W/Bar")
                    .Items.Add("Diamonds W/Bar")
                    .Items.Add("Up Triangles W/Bar")
                    .Items.Add("Down Triangles W/Bar")
                    .Items.Add("Up Arrows W/Bar")
                    .Items.Add("Down Arrows W/Bar")
                    .Items.Add("Stars W/Bar")
                Case "milestone", "milestone complete"
                    .Items.Add("Diamond")
                    .Items.Add("Star")
                    .Items.Add("Up Triangle")
                    .Items.Add("Down Triangle")
                    .Items.Add("Circle/Oval")
                    .Items.Add("Up Arrow")
                    .Items.Add("Down Arrow")
                Case "timeline"
                    ' A timeline type yields a one-item list, so its only choice is index 0.
                    .Items.Add("Rectangle")
                Case Else
                    ' Types that match no Case get the full 16-entry list from
                    ' PopulateAllShapeStyles.
                    PopulateAllShapeStyles(box)
            End Select

        End With
    End Sub
    ''' <summary>
    ''' 63 entries: Auto, Contact and Project, then Text1 to Text30, Number1 to Number20 and Outline
    ''' Code1 to Outline Code10. There is no space before the digit.
    ''' </summary>
    Public Shared Sub PopulateMSPTaskTypeFields(box As System.Windows.Forms.ComboBox)
        Dim i As Integer
        ' Index map: Auto 0, Contact 1, Project 2, Text1 to Text30 at 3 to 32, Number1 to Number20
        ' at 33 to 52, and Outline Code1 to Outline Code10 at 53 to 62.
        With box
            .Items.Clear()
            .Items.Add("Auto")
            .Items.Add("Contact")
            .Items.Add("Project")
            For i = 1 To 30
                ' & turns i into text with no padding, giving Text1 to Text9 and then Text10 to
                ' Text30. Sorting these as text would put Text10 before Text2, so the list relies
                ' on this insertion order.
                .Items.Add("Text" & i)
            Next
            For i = 1 To 20
                .Items.Add("Number" & i)
            Next
            For i = 1 To 10
                .Items.Add("Outline Code" & i)
            Next
        End With
    End Sub
    Public Shared Sub PopulateMSPTaskTypeFields(box As System.Windows.Controls.ComboBox)
        Dim i As Integer
        ' Same 63 entries and index map as the Windows Forms overload.
        With box
            .Items.Clear()
            .Items.Add("Auto")
            .Items.Add("Contact")
            .Items.Add("Project")
            For i = 1 To 30
                .Items.Add("Text" & i)
            Next
            For i = 1 To 20
                .Items.Add("Number" & i)
            Next
            For i = 1 To 10
                .Items.Add("Outline Code" & i)
            Next
        End With
    End Sub
    ''' <summary>
    ''' 63 entries: three matching keys, then the same numbered Text, Number and Outline Code fields
    ''' as PopulateMSPTaskTypeFields.
    ''' </summary>
    Public Shared Sub PopulateMSPMatchingOptions(box As System.Windows.Forms.ComboBox)
        Dim i As Integer
        ' Only the first three entries differ from PopulateMSPTaskTypeFields. "Project" is index 2
        ' in both lists, and from index 3 on both hold the same text at the same index.
        With box
            .Items.Clear()
            .Items.Add("Unique ID")
            .Items.Add("Category + Unique ID")
            .Items.Add("Project")
            For i = 1 To 30
                .Items.Add("Text" & i)
            Next
            For i = 1 To 20
                .Items.Add("Number" & i)
            Next
            For i = 1 To 10
                .Items.Add("Outline Code" & i)
            Next
        End With
    End Sub
    Public Shared Sub PopulateMSPMatchingOptions(box As System.Windows.Controls.ComboBox)
        Dim i As Integer
        ' Same 63 entries as the Windows Forms overload, starting with "Unique ID" at index 0.
        With box
            .Items.Clear()
            .Items.Add("Unique ID")
            .Items.Add("Category + Unique ID")
            .Items.Add("Project")
            For i = 1 To 30
                .Items.Add("Text" & i)
            Next
            For i = 1 To 20
                .Items.Add("Number" & i)
            Next
            For i = 1 To 10
                .Items.Add("Outline Code" & i)
            Next
        End With
    End Sub
    ''' <summary>
    ''' 45 entries. Unlike the task-type list, this one has no Number fields.
    ''' </summary>
    Public Shared Sub PopulateMSPTextDisplayOptions(box As System.Windows.Forms.ComboBox)
        Dim i As Integer
        ' Index map: None 0, Name 1, Contact 2, Project 3, Duration 4, Text1 to Text30 at 5 to 34,
        ' and Outline Code1 to Outline Code10 at 35 to 44.
        With box
            .Items.Clear()
            .Items.Add("None")
            .Items.Add("Name")
            .Items.Add("Contact")
            .Items.Add("Project")
            .Items.Add("Duration")
            For i = 1 To 30
                .Items.Add("Text" & i)
            Next

            For i = 1 To 10
                .Items.Add("Outline Code" & i)
            Next
        End With
    End Sub
    Public Shared Sub PopulateMSPTextDisplayOptions(box As System.Windows.Controls.ComboBox)
        Dim i As Integer
        ' Same 45 entries and index map as the Windows Forms overload.
        With box
            .Items.Clear()
            .Items.Add("None")
            .Items.Add("Name")
            .Items.Add("Contact")
            .Items.Add("Project")
            .Items.Add("Duration")
            For i = 1 To 30
                .Items.Add("Text" & i)
            Next

            For i = 1 To 10
                .Items.Add("Outline Code" & i)
            Next
        End With
    End Sub
    ''' <summary>
    ''' Only Text1 to Text30, 30 entries.
    ''' </summary>
    Public Shared Sub PopulateMSPTextFields(box As System.Windows.Forms.ComboBox)
        Dim i As Integer
        With box
            .Items.Clear()

            ' Index k holds "Text" followed by k + 1, so Text1 is index 0 and Text30 is index 29.
            For i = 1 To 30
                .Items.Add("Text" & i)
            Next
        End With
    End Sub
    Public Shared Sub PopulateMSPTextFields(box As System.Windows.Controls.ComboBox)
        Dim i As Integer
        With box
            .Items.Clear()

            ' Same 30 entries, with Text1 at index 0.
            For i = 1 To 30
                .Items.Add("Text" & i)
            Next
        End With
    End Sub
    ''' <summary>
    ''' 23 entries: three built-in percent fields, then Number1 to Number20.
    ''' </summary>
    Public Shared Sub PopulateMSPPctCompleteOptions(box As System.Windows.Forms.ComboBox)
        Dim i As Integer

        With box
            ' Index map: the three built-in percent fields at 0 to 2, then Number1 at 3 through
            ' Number20 at 22.
            .Items.Clear()
            .Items.Add("% Complete")
            .Items.Add("Physical % Complete")
            .Items.Add("% Work Complete")

            For i = 1 To 20
                .Items.Add("Number" & i)
            Next
        End With
    End Sub
    Public Shared Sub PopulateMSPPctCompleteOptions(box As System.Windows.Controls.ComboBox)
        Dim i As Integer

        With box
            ' Same 23 entries and index map as the Windows Forms overload.
            .Items.Clear()
            .Items.Add("% Complete")
            .Items.Add("Physical % Complete")
            .Items.Add("% Work Complete")

            For i = 1 To 20
                .Items.Add("Number" & i)
            Next
        End With
    End Sub

    ''' <summary>
    ''' 22 entries: two early/late pairs, then pairs written as "Start1/Finish1" and
    ''' "Baseline1Start/Baseline1Finish". There is no plain Start/Finish pair in this list.
    ''' </summary>
    Public Shared Sub PopulateMSPStartFinishFields(box As System.Windows.Forms.ComboBox)
        Dim i As Integer

        With box
            ' Index map: early pair 0, late pair 1, Start1/Finish1 to Start10/Finish10 at 2 to 11,
            ' and the Baseline1 to Baseline10 pairs at 12 to 21. Each entry joins a start field
            ' and a finish field with "/".
            .Items.Clear()
            .Items.Add("EarlyStart/EarlyFinish")
            .Items.Add("LateStart/LateFinish")
            For i = 1 To 10
                ' Worked value: i = 3 gives "Start3/Finish3".
                .Items.Add("Start" & i & "/Finish" & i)
            Next
            For i = 1 To 10
                ' Worked value: i = 3 gives "Baseline3Start/Baseline3Finish". The number sits
                ' between "Baseline" and "Start" or "Finish", not at the end.
                .Items.Add("Baseline" & i & "Start/Baseline" & i & "Finish")
            Next
        End With
    End Sub
    ''' <summary>
    ''' 24 entries. BaselineStart/BaselineFinish sits at index 13, between the numbered Start/Finish
    ''' pairs and the numbered baseline pairs.
    ''' </summary>
    Public Shared Sub PopulateTaskDateFields(box As System.Windows.Forms.ComboBox)
        Dim i As Integer
        With box
            ' Index map: Start/Finish 0, early 1, late 2, numbered pairs 3 to 12, then the
            ' unnumbered baseline pair at 13 and the Baseline1 to Baseline10 pairs at 14 to 23.
            ' Compared with PopulateMSPStartFinishFields, the numbered pairs shift by one and the
            ' baseline pairs by two.
            .Items.Clear()
            .Items.Add("Start/Finish")
            .Items.Add("EarlyStart/EarlyFinish")
            .Items.Add("LateStart/LateFinish")
            For i = 1 To 10
                .Items.Add("Start" & i & "/Finish" & i)
            Next
            .Items.Add("BaselineStart/BaselineFinish")
            For i = 1 To 10
                .Items.Add("Baseline" & i & "Start/Baseline" & i & "Finish")
            Next
        End With
    End Sub
    Public Shared Sub PopulateTaskDateFields(box As System.Windows.Controls.ComboBox)
        Dim i As Integer
        With box
            ' Same 24 entries and index map as the Windows Forms overload.
            .Items.Clear()
            .Items.Add("Start/Finish")
            .Items.Add("EarlyStart/EarlyFinish")
            .Items.Add("LateStart/LateFinish")
            For i = 1 To 10
                .Items.Add("Start" & i & "/Finish" & i)
            Next
            .Items.Add("BaselineStart/BaselineFinish")
            For i = 1 To 10
                .Items.Add("Baseline" & i & "Start/Baseline" & i & "Finish")
            Next
        End With
    End Sub
    ''' <summary>
    ''' WPF only. It lists the 24 date pairs of PopulateTaskDateFields, then the 60 single fields of
    ''' PopulateMilestoneDateFields in the same order: 84 entries.
    ''' </summary>
    Public Shared Sub PopulateTaskandMilestoneDateFields(box As System.Windows.Controls.ComboBox)
        Dim i As Integer
        With box
            ' Every pair entry contains "/" and no single-field entry does, so the slash tells
            ' which half of the list an entry comes from. "Start" at index 24 begins the single
            ' fields.
            .Items.Clear()
            .Items.Add("Start/Finish")
            .Items.Add("EarlyStart/EarlyFinish")
            .Items.Add("LateStart/LateFinish")
            For i = 1 To 10
                .Items.Add("Start" & i & "/Finish" & i)
            Next
            .Items.Add("BaselineStart/BaselineFinish")
            For i = 1 To 10
                .Items.Add("Baseline" & i & "Start/Baseline" & i & "Finish")
            Next
            ' From here the entries match PopulateMilestoneDateFields one for one, so milestone
            ' index k is index k + 24 in this list.
            .Items.Add("Start")
            .Items.Add("Finish")
            .Items.Add("BaselineStart")
            .Items.Add("BaselineFinish")
            .Items.Add("EarlyStart")
            .Items.Add("EarlyFinish")
            .Items.Add("LateStart")
            .Items.Add("LateFinish")
            .Items.Add("Deadline")
            .Items.Add("Resume")
            For i = 1 To 10
                .Items.Add("Start" & i)
            Next
            For i = 1 To 10
                .Items.Add("Finish" & i)
            Next
            For i = 1 To 10
                .Items.Add("Baseline" & i & "Start")
            Next
            For i = 1 To 10
                .Items.Add("Baseline" & i & "Finish")
            Next
            For i = 1 To 10
                .Items.Add("Date" & i)
            Next
        End With
    End Sub
    ''' <summary>
    ''' Same 22 pairs as the Windows Forms overload, with no plain Start/Finish pair.
    ''' </summary>
    Public Shared Sub PopulateMSPStartFinishFields(box As System.Windows.Controls.ComboBox)
        Dim i As Integer

        With box
            ' Index map as in the Windows Forms overload: 0 and 1 for the early and late pairs, 2
            ' to 11 for the numbered pairs, 12 to 21 for the baseline pairs.
            .Items.Clear()
            .Items.Add("EarlyStart/EarlyFinish")
            .Items.Add("LateStart/LateFinish")
            For i = 1 To 10
                .Items.Add("Start" & i & "/Finish" & i)
            Next
            For i = 1 To 10
                .Items.Add("Baseline" & i & "Start/Baseline" & i & "Finish")
            Next
        End With
    End Sub

    ''' <summary>
    ''' 54 entries. Each early/late field comes just ahead of its numbered block, then baseline and
    ''' Date fields follow.
    ''' </summary>
    Public Shared Sub PopulateMSPDateFields(box As System.Windows.Forms.ComboBox)
        Dim i As Integer
        With box
            ' Index map: EarlyStart 0, LateStart 1, Start1 to Start10 at 2 to 11, EarlyFinish 12,
            ' LateFinish 13, Finish1 to Finish10 at 14 to 23, baseline starts 24 to 33, baseline
            ' finishes 34 to 43, Date1 to Date10 at 44 to 53.
            .Items.Clear()
            .Items.Add("EarlyStart")
            .Items.Add("LateStart")
            For i = 1 To 10
                .Items.Add("Start" & i)
            Next
            .Items.Add("EarlyFinish")
            .Items.Add("LateFinish")
            For i = 1 To 10
                .Items.Add("Finish" & i)
            Next

            For i = 1 To 10
                .Items.Add("Baseline" & i & "Start")
            Next
            For i = 1 To 10
                .Items.Add("Baseline" & i & "Finish")
            Next

            For i = 1 To 10
                .Items.Add("Date" & i)
            Next
        End With
    End Sub
    ''' <summary>
    ''' 60 entries: ten named fields, then five numbered blocks of ten.
    ''' </summary>
    Public Shared Sub PopulateMilestoneDateFields(box As System.Windows.Forms.ComboBox)
        Dim i As Integer

        With box
            ' Index map: the ten named fields at 0 to 9, Start1 to Start10 at 10 to 19, Finish1 to
            ' Finish10 at 20 to 29, numbered baseline starts at 30 to 39, baseline finishes at 40
            ' to 49, and Date1 to Date10 at 50 to 59.
            .Items.Clear()
            .Items.Add("Start")
            .Items.Add("Finish")
            .Items.Add("BaselineStart")
            .Items.Add("BaselineFinish")
            .Items.Add("EarlyStart")
            .Items.Add("EarlyFinish")
            .Items.Add("LateStart")
            .Items.Add("LateFinish")
            .Items.Add("Deadline")
            .Items.Add("Resume")
            For i = 1 To 10
                .Items.Add("Start" & i)
            Next
            For i = 1 To 10
                .Items.Add("Finish" & i)
            Next
            For i = 1 To 10
                .Items.Add("Baseline" & i & "Start")
            Next
            For i = 1 To 10
                .Items.Add("Baseline" & i & "Finish")
            Next
            For i = 1 To 10
                .Items.Add("Date" & i)
            Next
        End With
    End Sub
    Public Shared Sub PopulateMilestoneDateFields(box As System.Windows.Controls.ComboBox)
        Dim i As Integer

        With box
            ' Same 60 entries and index map as the Windows Forms overload, beginning with Start at
            ' index 0.
            .Items.Clear()
            .Items.Add("Start")
            .Items.Add("Finish")
            .Items.Add("BaselineStart")
            .Items.Add("BaselineFinish")
            .Items.Add("EarlyStart")
            .Items.Add("EarlyFinish")
            .Items.Add("LateStart")
            .Items.Add("LateFinish")
            .Items.Add("Deadline")
            .Items.Add("Resume")
            For i = 1 To 10
                .Items.Add("Start" & i)
            Next
            For i = 1 To 10
                .Items.Add("Finish" & i)
            Next
            For i = 1 To 10
                .Items.Add("Baseline" & i & "Start")
            Next
            For i = 1 To 10
                .Items.Add("Baseline" & i & "Finish")
            Next
            For i = 1 To 10
                .Items.Add("Date" & i)
            Next
        End With
    End Sub
    ''' <summary>
    ''' 50 entries, only the numbered Start, Finish, baseline and Date fields.
    ''' </summary>
    Public Shared Sub PopulateMSPDateFields(box As System.Windows.Controls.ComboBox)
        Dim i As Integer

        With box
            ' This WPF overload has 50 entries, while the Windows Forms overload has 54, because
            ' the four early and late fields are not here. Start1 is index 0 here but 2 there, and
            ' Date1 is index 40 here but 44 there.
            .Items.Clear()
            For i = 1 To 10
                .Items.Add("Start" & i)
            Next
            For i = 1 To 10
                .Items.Add("Finish" & i)
            Next

            For i = 1 To 10
                .Items.Add("Baseline" & i & "Start")
            Next
            For i = 1 To 10
                .Items.Add("Baseline" & i & "Finish")
            Next

            For i = 1 To 10
                .Items.Add("Date" & i)
            Next
        End With
    End Sub
    Public Shared Sub PopulateOpenMSProjectFileNames(box As System.Windows.Forms.ComboBox)
        Dim n As Integer, fnsArray() As String
        ' The names are fetched before Clear. If GetOpenProjectFileNames throws, the box keeps its
        ' old items, because the clearing step is never reached.
        fnsArray = MSPUtilities.GetOpenProjectFileNames()

        With box
            .Items.Clear()
            ' This parses as (fnsArray Is Nothing) = False, so the loop runs only when an array
            ' came back. If Nothing came back, the box stays empty after the Clear.
            If fnsArray Is Nothing = False Then
                ' UBound of an empty array is -1, so an empty result adds nothing.
                For n = 0 To UBound(fnsArray)
                    ' Names are added in the order returned. A duplicate name becomes a duplicate
                    ' item, since nothing is filtered or sorted.
                    .Items.Add(fnsArray(n))
                Next
            End If
        End With
    End Sub
    Public Shared Sub PopulateOpenMSProjectFileNames(box As System.Windows.Controls.ComboBox)
        Dim n As Integer, fnsArray() As String
        ' Same sequence as the Windows Forms overload: fetch the names, clear the box, then add
        ' each name only if an array came back.
        fnsArray = MSPUtilities.GetOpenProjectFileNames()

        With box
            .Items.Clear()
            ' Same test as the Windows Forms overload: (fnsArray Is Nothing) = False. A Nothing
            ' result leaves the box empty.
            If fnsArray Is Nothing = False Then
                ' An empty array gives a UBound of -1, so the loop runs no passes and the box
                ' stays empty.
                For n = 0 To UBound(fnsArray)
                    .Items.Add(fnsArray(n))
                Next
            End If
        End With
    End Sub
    ''' <summary>
    ''' 21 entries: BaselineStart, then Start1 to Start10 and Baseline1Start to Baseline10Start.
    ''' </summary>
    Public Shared Sub PopulateMSPStartFields(box As System.Windows.Forms.ComboBox)
        Dim i As Integer

        With box
            ' Index map: BaselineStart 0, Start1 to Start10 at 1 to 10, and Baseline1Start to
            ' Baseline10Start at 11 to 20.
            .Items.Clear()
            .Items.Add("BaselineStart")
            For i = 1 To 10
                .Items.Add("Start" & i)
            Next
            For i = 1 To 10
                .Items.Add("Baseline" & i & "Start")
            Next
        End With
    End Sub
    Public Shared Sub PopulateMSPStartFields(box As System.Windows.Controls.ComboBox)
        Dim i As Integer

        With box
            ' Same 21 entries and index map as the Windows Forms overload.
            .Items.Clear()
            .Items.Add("BaselineStart")
            For i = 1 To 10
                .Items.Add("Start" & i)
            Next
            For i = 1 To 10
                .Items.Add("Baseline" & i & "Start")
            Next
        End With
    End Sub
    ''' <summary>
    ''' 21 entries: BaselineFinish, then Finish1 to Finish10 and Baseline1Finish to
    ''' Baseline10Finish.
    ''' </summary>
    Public Shared Sub PopulateMSPFinishFields(box As System.Windows.Forms.ComboBox)
        Dim i As Integer

        With box
            ' The index map mirrors PopulateMSPStartFields: BaselineFinish 0, Finish1 to Finish10
            ' at 1 to 10, Baseline1Finish to Baseline10Finish at 11 to 20. The same index names
            ' the matching start and finish field in the two lists.
            .Items.Clear()
            .Items.Add("BaselineFinish")
            For i = 1 To 10
                .Items.Add("Finish" & i)
            Next
            For i = 1 To 10
                .Items.Add("Baseline" & i & "Finish")
            Next
        End With
    End Sub
    Public Shared Sub PopulateMSPFinishFields(box As System.Windows.Controls.ComboBox)
        Dim i As Integer

        With box
            ' Same 21 entries as the Windows Forms overload, so index 1 is Finish1 in both.
            .Items.Clear()
            .Items.Add("BaselineFinish")
            For i = 1 To 10
                .Items.Add("Finish" & i)
            Next
            For i = 1 To 10
                .Items.Add("Baseline" & i & "Finish")
            Next
        End With
    End Sub
    ''' <summary>
    ''' Fills gridline choices that fit the timeline scale. Items are the description text of each
    ''' enum member, not the members themselves, so reading a choice back means mapping text to the
    ''' enum.
    ''' </summary>
    Public Shared Sub PopulateGridlineFrequency(box As System.Windows.Controls.ComboBox, tlFormat As TimelineFormat)
        With box
            .Items.Clear()

            ' A TimelineFormat not named in any Case leaves the box empty, because nothing is
            ' added after the Clear.
            Select Case tlFormat

                ' Each combined scale takes the list of its finer half: DailyAndHourly gets the
                ' hourly list and MonthlyAndDaily the daily list. Eight TimelineFormat values are
                ' named across the five branches.
                Case TimelineFormat.Hourly, TimelineFormat.DailyAndHourly
                    ' Enum.GetValues returns members sorted by underlying value, not in
                    ' declaration order. Item positions follow the numeric values of the enum.
                    For Each Gridlines As HourlyGridlineFrequency In [Enum].GetValues(GetType(HourlyGridlineFrequency))
                        ' GetValues returns an Array of boxed members. The typed loop variable
                        ' turns each back into HourlyGridlineFrequency before DescriptionAttr
                        ' produces the text that is added.
                        .Items.Add(Gridlines.DescriptionAttr())
                    Next
                Case TimelineFormat.Daily, TimelineFormat.MonthlyAndDaily
                    For Each Gridlines As DailyGridlineFrequency In [Enum].GetValues(GetType(DailyGridlineFrequency))
                        .Items.Add(Gridlines.DescriptionAttr())
                    Next
                ' QuarterlyAndMonthly takes the monthly frequency list, not the quarterly one.
                Case TimelineFormat.QuarterlyAndMonthly, TimelineFormat.Monthly
                    For Each Gridlines As MonthlyGridlineFrequency In [Enum].GetValues(GetType(MonthlyGridlineFrequency))
                        .Items.Add(Gridlines.DescriptionAttr())
                    Next
                ' Only the plain Quarterly scale reaches the QuarterlyGridlineFrequency list,
                ' because the combined quarterly scale was taken by the monthly branch.
                Case TimelineFormat.Quarterly
                    For Each Gridlines As QuarterlyGridlineFrequency In [Enum].GetValues(GetType(QuarterlyGridlineFrequency))
                        .Items.Add(Gridlines.DescriptionAttr())
                    Next
                Case TimelineFormat.Yearly
                    ' Yearly offers a single choice, the description of GridlineFrequency.EveryYear.
                    .Items.Add(GridlineFrequency.EveryYear.DescriptionAttr())

            End Select


        End With

    End Sub

    ''' <summary>
    ''' Same mapping from scale to frequency list as the WPF overload. Any other scale leaves the
    ''' box empty.
    ''' </summary>
    Public Shared Sub PopulateGridlineFrequency(box As System.Windows.Forms.ComboBox, tlFormat As TimelineFormat)
        With box
            .Items.Clear()

            ' Worked case: tlFormat = MonthlyAndDaily falls into the second branch and lists the
            ' DailyGridlineFrequency descriptions, the same items that Daily gets.
            Select Case tlFormat

                Case TimelineFormat.Hourly, TimelineFormat.DailyAndHourly
                    For Each Gridlines As HourlyGridlineFrequency In [Enum].GetValues(GetType(HourlyGridlineFrequency))
                        .Items.Add(Gridlines.DescriptionAttr())
                    Next
                Case TimelineFormat.Daily, TimelineFormat.MonthlyAndDaily
                    For Each Gridlines As DailyGridlineFrequency In [Enum].GetValues(GetType(DailyGridlineFrequency))
                        .Items.Add(Gridlines.DescriptionAttr())
                    Next
                Case TimelineFormat.QuarterlyAndMonthly, TimelineFormat.Monthly
                    For Each Gridlines As MonthlyGridlineFrequency In [Enum].GetValues(GetType(MonthlyGridlineFrequency))
                        .Items.Add(Gridlines.DescriptionAttr())
                    Next
                Case TimelineFormat.Quarterly
                    For Each Gridlines As QuarterlyGridlineFrequency In [Enum].GetValues(GetType(QuarterlyGridlineFrequency))
                        .Items.Add(Gridlines.DescriptionAttr())
                    Next
                Case TimelineFormat.Yearly
                    .Items.Add(GridlineFrequency.EveryYear.DescriptionAttr())

            End Select


        End With

    End Sub

    ''' <summary>
    ''' Adds only legend types that are missing from Legend.GetDefaultLegendsCollection. The box is
    ''' not cleared, so entries follow whatever is already there, and a second call adds them again.
    ''' </summary>
    Public Shared Sub PopulateCustomLegendTypes(box As System.Windows.Forms.ComboBox)
        ' Worked case: if LegendTypesArray held Task, Milestone and Custom A, and the default
        ' collection held Task and Milestone, only Custom A would be added, after any items
        ' already in the box.
        Dim PPTLegendTypes() As String = LegendDefaultSettings.LegendTypesArray
        Dim BRASATECLegendTypes() As String = Legend.GetDefaultLegendsCollection
        ' The loop runs up to Length - 1, so a zero-length LegendTypesArray runs no passes and
        ' adds nothing.
        For i As Integer = 0 To PPTLegendTypes.Length - 1
            ' Contains on a String array compares exact text including case, so "task" and "Task"
            ' count as different types.
            If Not BRASATECLegendTypes.Contains(PPTLegendTypes(i)) Then
                ' Entries keep LegendTypesArray order. The default collection only filters;
                ' nothing from it is added.
                box.Items.Add(PPTLegendTypes(i))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same filtering as the Windows Forms overload. The box is not cleared here either.
    ''' </summary>
    Public Shared Sub PopulateCustomLegendTypes(box As System.Windows.Controls.ComboBox)
        ' Both arrays are fetched once, before the loop, not on each pass.
        Dim PPTLegendTypes() As String = LegendDefaultSettings.LegendTypesArray
        Dim BRASATECLegendTypes() As String = Legend.GetDefaultLegendsCollection
        For i As Integer = 0 To PPTLegendTypes.Length - 1
            If Not BRASATECLegendTypes.Contains(PPTLegendTypes(i)) Then
                box.Items.Add(PPTLegendTypes(i))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Appends without clearing, like PopulateCustomLegendTypes. Timeline is always left out. When
    ''' includeMilestones is False, so is any type whose name contains "milestone" in any case.
    ''' </summary>
    Public Shared Sub PopulateTaskLegendTypes(box As System.Windows.Forms.ComboBox, Optional includeMilestones As Boolean = True)
        ' Worked case with includeMilestones False: "Task" is added, "Milestone Complete" contains
        ' "milestone" once lowered and is skipped, and "Timeline" is skipped by the first test.
        Dim PPTLegendTypes() As String = LegendDefaultSettings.LegendTypesArray
        ' With the default True, this adds the same names PopulateCBTaskType lists. The
        ' differences are that it appends instead of clearing, and it matches Timeline ignoring
        ' case under the invariant culture instead of lowering under the current one.
        For i As Integer = 0 To PPTLegendTypes.Length - 1
            ' The comparison ignores case under the invariant culture, so "TIMELINE" is left out
            ' too.
            If Not PPTLegendTypes(i).Equals("Timeline", StringComparison.InvariantCultureIgnoreCase) Then
                If Not includeMilestones Then
                    If Not PPTLegendTypes(i).ToLower.Contains("milestone") Then box.Items.Add(PPTLegendTypes(i))
                Else
                    box.Items.Add(PPTLegendTypes(i))
                End If
            End If
        Next
    End Sub


#End Region '' Population Functions

End Class
