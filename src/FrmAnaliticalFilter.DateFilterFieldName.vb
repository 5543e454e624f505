' Builds the text of filter conditions for a query WHERE clause from phrases picked on the form,
' and reacts to the form's value combo boxes and help button. The date builder turns a phrase such
' as "last week" or "on day 5" into an expression on the bracketed field, using functions like
' DATEADD, CDATE and format that the database engine evaluates when the query runs. The string
' builder produces LIKE, NOT LIKE or NULL tests, and getRadioVal supplies the AND/OR joiner for a
' numbered condition row. A caller concatenates these fragments, and any phrase a builder does not
' recognise is returned to it unchanged.
Imports VB = Microsoft.VisualBasic
Partial Public Class FrmAnaliticalFilter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns one condition on fldname selected by the phrase p1. Only the six comparison phrases
    ''' use val; every relative phrase reads now() inside the query, so its result depends on the
    ''' database clock when the query runs, not when the text is built. For example, fldname "Due"
    ''' with "today" yields " format([Due],'mm/dd/yyyy') =
    ''' format(dateadd('y',now(),0),'mm/dd/yyyy')".
    ''' </summary>
    Private Function DateFilterFieldName(fldname As String, p1 As String, val As Date) As String
        ' Week bounds come from n = DATEDIFF('ww',0,now()), the count of week boundaries since day
        ' zero, with n weeks added back to a base date. thisweekstart is day 0 + n weeks and
        ' thisweekEND is day 7 + n weeks. lastweekEND is day 14 + n weeks and serves as the upper
        ' bound of "next week". lastweekstart counts from day 7, which gives one week before
        ' thisweekstart.
        Dim thisweekstart As String = " DATEADD('ww', DATEDIFF('ww',0,now()), 0) "
        Dim thisweekEND As String = " DATEADD('ww', DATEDIFF('ww',0,now()), 7) "
        Dim lastweekstart As String = " DATEADD('ww', DATEDIFF('ww',7,now()), 0) "
        Dim lastweekEND As String = " DATEADD('ww', DATEDIFF('ww',0,now()), 14) "
        ' The brackets let field names containing spaces or reserved words be used in the
        ' expression.
        fldname = "[" + fldname + "]"
        Select Case p1
            Case "equals"
                ' The & operator converts val with Visual Basic's Date-to-string conversion, so
                ' the text that CDATE receives follows the current culture's date format.
                Return " " + fldname + " = CDATE ( '" & val & "')"
            Case "does not equals"
                Return " " + fldname + " <> CDATE ( '" & val & "')"
            Case "less than"
                Return " " + fldname + " < CDATE ('" & val & "')"
            Case "less than or equals"
                Return " " + fldname + " <= CDATE ('" & val & "')"
            Case "greater than"
                Return " " + fldname + " > CDATE ('" & val & "')"
            Case "greater than or equals"
                Return " " + fldname + " >= CDATE ('" & val & "')"
            Case "tomorrow"
                ' Both sides are formatted to mm/dd/yyyy text, so the time of day is dropped and
                ' any time on the matching day passes.
                Return " format(" + fldname + ",'mm/dd/yyyy') = format(dateadd('y',now(),1),'mm/dd/yyyy')"
            Case "today"
                Return " format(" + fldname + ",'mm/dd/yyyy') = format(dateadd('y',now(),0),'mm/dd/yyyy')"
            Case "yesterday"
                Return " format(" + fldname + ",'mm/dd/yyyy') = format(dateadd('y',now(),-1),'mm/dd/yyyy')"
            Case "next week"
                ' Each week range includes its start and excludes its end, so a value exactly at a
                ' boundary falls in the later week only.
                Return " (" + fldname + " >= " + thisweekEND + " AND " + fldname + " < " + lastweekEND + ") "
            Case "this week"
                Return " (" + fldname + " >= " + thisweekstart + " AND " + fldname + " < " + thisweekEND + ") "
            Case "last week"
                Return " (" + fldname + " >= " + lastweekstart + " AND " + fldname + " < " + thisweekstart + ") "
            Case "next month"
                ' Only the month number is compared, so a row from any year whose month matches
                ' passes. For example, in March "next month" matches April values of every year.
                Return "month(" + fldname + ")=month(dateadd('m',+1,now()))"
            Case "this month"
                Return "month(" + fldname + ")=month(now())"
            Case "last month"
                Return "month(" + fldname + ")=month(dateadd('m',-1,now()))"
            Case "next quarter"
                ' DatePart('q') gives 1 to 4, and, as with months, only the quarter number is
                ' compared.
                Return "datepart('q'," + fldname + ")=DatePart('q',dateadd('q',1,now()))"
            Case "this quarter"
                Return "datepart('q'," + fldname + ")=DatePart('q',now())"
            Case "last quarter"
                Return "datepart('q'," + fldname + ")=DatePart('q',dateadd('q',-1,now()))"
            Case "next year"
                ' The year is compared as a number, so "next year" made in 2024 matches rows whose
                ' year is 2025.
                Return "year(" + fldname + ")=year(now())+1"
            Case "this year"
                Return "year(" + fldname + ")=year(now())"
            Case "last year"
                Return "year(" + fldname + ")=year(now())-1"
            Case "quarter 1"
                ' The fixed quarter, month and day phrases compare against a literal number and
                ' ignore the rest of the date.
                Return "datepart('q'," + fldname + ")=1"
            Case "quarter 2"
                Return "datepart('q'," + fldname + ")=2"
            Case "quarter 3"
                Return "datepart('q'," + fldname + ")=3"
            Case "quarter 4"
                Return "datepart('q'," + fldname + ")=4"
            Case "january"
                Return "month(" + fldname + ")=1"
            Case "february"
                Return "month(" + fldname + ")=2"
            Case "march"
                Return "month(" + fldname + ")=3"
            Case "april"
                Return "month(" + fldname + ")=4"
            Case "may"
                Return "month(" + fldname + ")=5"
            Case "june"
                Return "month(" + fldname + ")=6"
            Case "july"
                Return "month(" + fldname + ")=7"
            Case "august"
                Return "month(" + fldname + ")=8"
            Case "september"
                Return "month(" + fldname + ")=9"
            Case "october"
                Return "month(" + fldname + ")=10"
            Case "november"
                Return "month(" + fldname + ")=11"
            Case "december"
                Return "month(" + fldname + ")=12"
            Case "on day 1"
                Return "day(" + fldname + ")=1"
            Case "on day 2"
                Return "day(" + fldname + ")=2"
            Case "on day 3"
                Return "day(" + fldname + ")=3"
            Case "on day 4"
                Return "day(" + fldname + ")=4"
            Case "on day 5"
                Return "day(" + fldname + ")=5"
            Case "on day 6"
                Return "day(" + fldname + ")=6"
            Case "on day 7"
                Return "day(" + fldname + ")=7"
            Case "on day 8"
                Return "day(" + fldname + ")=8"
            Case "on day 9"
                Return "day(" + fldname + ")=9"
            Case "on day 10"
                Return "day(" + fldname + ")=10"
            Case "on day 11"
                Return "day(" + fldname + ")=11"
            Case "on day 12"
                Return "day(" + fldname + ")=12"
            Case "on day 13"
                Return "day(" + fldname + ")=13"
            Case "on day 14"
                Return "day(" + fldname + ")=14"
            Case "on day 15"
                Return "day(" + fldname + ")=15"
            Case "on day 16"
                Return "day(" + fldname + ")=16"
            Case "on day 17"
                Return "day(" + fldname + ")=17"
            Case "on day 18"
                Return "day(" + fldname + ")=18"
            Case "on day 19"
                Return "day(" + fldname + ")=19"
            Case "on day 20"
                Return "day(" + fldname + ")=20"
            Case "on day 21"
                Return "day(" + fldname + ")=21"
            Case "on day 22"
                Return "day(" + fldname + ")=22"
            Case "on day 23"
                Return "day(" + fldname + ")=23"
            Case "on day 24"
                Return "day(" + fldname + ")=24"
            Case "on day 25"
                Return "day(" + fldname + ")=25"
            Case "on day 26"
                Return "day(" + fldname + ")=26"
            Case "on day 27"
                Return "day(" + fldname + ")=27"
            Case "on day 28"
                Return "day(" + fldname + ")=28"
            Case "on day 29"
                Return "day(" + fldname + ")=29"
            Case "on day 30"
                Return "day(" + fldname + ")=30"
            Case "on day 31"
                Return "day(" + fldname + ")=31"
            Case "on sunday"
                ' Weekday gives the day number and WeekdayName turns it into a name, which is
                ' compared as text with the English day name in the literal.
                Return " WeekdayName(Weekday(" + fldname + ")) ='Sunday'"
            Case "on monday"
                Return "WeekdayName(Weekday(" + fldname + "))='Monday'"
            Case "on tuesday"
                Return "WeekdayName(Weekday(" + fldname + "))='Tuesday'"
            Case "on wednesday"
                Return "WeekdayName(Weekday(" + fldname + "))='Wednesday'"
            Case "on thursday"
                Return "WeekdayName(Weekday(" + fldname + "))='Thursday'"
            Case "on friday"
                Return "WeekdayName(Weekday(" + fldname + "))='Friday'"
            Case "on saturday"
                Return "WeekdayName(Weekday(" + fldname + "))='Saturday'"
            Case Else
                ' An unrecognised phrase comes back as it is, so the caller receives p1 itself
                ' rather than a condition.
                Return p1
        End Select
    End Function

    ''' <summary>
    ''' Maps condition row p1 (1 to 11) to the joiner chosen by that row's OptAnd radio button. "
    ''' AND " is returned when the button is checked and "  OR " otherwise. Both strings are five
    ''' characters, padded with spaces so they can sit between two conditions. Any other p1 returns
    ''' its own digits as text.
    ''' </summary>
    Private Function getRadioVal(p1 As Integer) As String
        Select Case p1
            Case 1
                If OptAnd1.Checked = True Then
                    Return " AND "
                Else
                    Return "  OR "
                End If
            Case 2
                If OptAnd2.Checked = True Then
                    Return " AND "
                Else
                    Return "  OR "
                End If
            Case 3
                If OptAnd3.Checked = True Then
                    Return " AND "
                Else
                    Return "  OR "
                End If
            Case 4
                If OptAnd4.Checked = True Then
                    Return " AND "
                Else
                    Return "  OR "
                End If
            Case 5
                If OptAnd5.Checked = True Then
                    Return " AND "
                Else
                    Return "  OR "
                End If
            Case 6
                If OptAnd6.Checked = True Then
                    Return " AND "
                Else
                    Return "  OR "
                End If
            Case 7
                If OptAnd7.Checked = True Then
                    Return " AND "
                Else
                    Return "  OR "
                End If
            Case 8
                If OptAnd8.Checked = True Then
                    Return " AND "
                Else
                    Return "  OR "
                End If
            Case 9
                If OptAnd9.Checked = True Then
                    Return " AND "
                Else
                    Return "  OR "
                End If
            Case 10
                If OptAnd10.Checked = True Then
                    Return " AND "
                Else
                    Return "  OR "
                End If
            Case 11
                If OptAnd11.Checked = True Then
                    Return " AND "
                Else
                    Return "  OR "
                End If
            Case Else
                Return CStr(p1)
        End Select
    End Function

    ''' <summary>
    ''' Builds a text condition for fldname from the comparison phrase filter and the value fldval.
    ''' For example, "Name", "ab", "begins with" gives "[Name] LIKE 'ab%'".
    ''' </summary>
    Private Function StringFilterVal(fldname As String, fldval As String, filter As String) As String
        fldname = "[" + fldname + "]"
        ' Doubling single quotes keeps a value such as O'Hara inside the quoted literal instead of
        ' ending it early.
        fldval = Replace(fldval, "'", "''")
        Select Case filter
            Case "equals"
                ' In Visual Basic a String compared with = Nothing is also equal when it is empty,
                ' so an empty value turns "equals" into an IS NULL test instead of LIKE ''.
                If fldval = Nothing Then
                    Return fldname + " IS NULL"
                Else
                    ' With no wildcard added, LIKE compares the whole value, but any wildcard
                    ' characters already in fldval still act as wildcards.
                    Return fldname + " LIKE '" + fldval + "'"
                End If
            Case "does not equals"
                If fldval = Nothing Then
                    Return fldname + " IS NOT NULL"
                Else
                    Return fldname + " NOT LIKE '" + fldval + "'"
                End If
            Case "contains"
                ' The % signs on both sides allow any text before and after the value. The
                ' contains and ends-with variants have no empty-value case, so an empty value
                ' gives patterns like '%%'.
                Return fldname + " LIKE '%" + fldval + "%'"
            Case "does not contains"
                Return fldname + " NOT LIKE '%" + fldval + "%'"
            Case "begins with"
                Return fldname + " LIKE '" + fldval + "%'"
            Case "does not begins with"
                Return fldname + " NOT LIKE '" + fldval + "%'"
            Case "ends with"
                Return fldname + " LIKE '%" + fldval + "'"
            Case "does not ends with"
                Return fldname + " NOT LIKE '%" + fldval + "'"
            Case Else
                ' An unknown phrase is returned unchanged, as in DateFilterFieldName.
                Return filter
        End Select
    End Function

    ''' <summary>
    ''' One handler serves all eleven value combo boxes.
    ''' </summary>
    Private Sub CboValue1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles _
        CboValue1.SelectedIndexChanged, CboValue2.SelectedIndexChanged,
        CboValue3.SelectedIndexChanged, CboValue4.SelectedIndexChanged, CboValue5.SelectedIndexChanged,
        CboValue6.SelectedIndexChanged, CboValue7.SelectedIndexChanged, CboValue8.SelectedIndexChanged,
        CboValue9.SelectedIndexChanged, CboValue10.SelectedIndexChanged, CboValue11.SelectedIndexChanged
        ' Because sender is typed Object, the calls on it are resolved at run time against
        ' whichever combo raised the event. Any exception is discarded by the empty Catch, so a
        ' failed call leaves the combo as it was without stopping the form.
        Try
            sender.add(sender.text)
            ' Sets the combo's text to the item just selected.
            sender.Text = sender.selecteditem
        Catch ex As Exception
        End Try
    End Sub

    Private Sub buttonHelp_Click(sender As Object, e As EventArgs) Handles buttonHelp.Click
        Try
            ' Opens the "Analytical Filter.html" topic in the help file named by gReHelpFile. The
            ' empty Catch discards any failure, such as an unavailable file, so the form keeps
            ' running.
            Help.ShowHelp(Me, gReHelpFile, HelpNavigator.Topic, "Analytical Filter.html")
        Catch ex As Exception

        End Try
    End Sub

End Class
