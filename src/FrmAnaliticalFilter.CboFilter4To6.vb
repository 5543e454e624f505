' Three selection handlers, one for each of the fourth to sixth filter rows, decide whether that
' row's value combo box is shown. Each reads the text of the combo box that raised the event and
' compares it with one fixed list of date phrases: weekdays, days 1 to 31, month names, quarters,
' and relative periods such as "last week" or "today". A phrase from the list hides the paired
' CboValue box, and any other text shows it. The handlers share no state and need no call order,
' since each touches only its own row.
Partial Public Class FrmAnaliticalFilter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every selection change of CboFilter4 and sets only CboValue4's visibility, so a
    ''' hidden box becomes visible again as soon as a phrase outside the list is picked.
    ''' </summary>
    Private Sub Cbofilter4_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboFilter4.SelectedIndexChanged
        ' Name and Text are resolved at run time on the untyped sender, so this relies on late
        ' binding and on sender exposing both members.
        Dim nombre As String = sender.name
        Dim valor As String = sender.text

        ' Matching is on the whole text: "on day 15" hides the box, while "on day 32" or an empty
        ' selection falls to Case Else and shows it.
        Select Case valor
            Case "on sunday", "on monday", "on tuesday", "on wednesday", "on thursday", "on friday", "on saturday", "on day 1", "on day 2", "on day 3", "on day 4", "on day 5", "on day 6", "on day 7", "on day 8", "on day 9", "on day 10", "on day 11", "on day 12", "on day 13", "on day 14", "on day 15", "on day 16", "on day 17", "on day 18", "on day 19", "on day 20", "on day 21", "on day 22", "on day 23", "on day 24", "on day 25", "on day 26", "on day 27", "on day 28", "on day 29", "on day 30", "on day 31", "july", "august", "september", "october", "november", "december", "january", "february", "march", "april", "may", "june", "quarter 1", "quarter 2", "quarter 3", "quarter 4", "last year", "this year", "next year", "last quarter", "this quarter", "next quarter", "last month", "this month", "next month", "last week", "this week", "next week", "yesterday", "today", "tomorrow"
                CboValue4.Visible = False
            Case Else
                CboValue4.Visible = True
        End Select
    End Sub

    ''' <summary>
    ''' Applies the same rule to row five, acting on CboValue5.
    ''' </summary>
    Private Sub Cbofilter5_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboFilter5.SelectedIndexChanged

        Dim nombre As String = sender.name
        Dim valor As String = sender.text

        ' The rows behave alike only while this list stays identical to the lists for rows four
        ' and six.
        Select Case valor
            Case "on sunday", "on monday", "on tuesday", "on wednesday", "on thursday", "on friday", "on saturday", "on day 1", "on day 2", "on day 3", "on day 4", "on day 5", "on day 6", "on day 7", "on day 8", "on day 9", "on day 10", "on day 11", "on day 12", "on day 13", "on day 14", "on day 15", "on day 16", "on day 17", "on day 18", "on day 19", "on day 20", "on day 21", "on day 22", "on day 23", "on day 24", "on day 25", "on day 26", "on day 27", "on day 28", "on day 29", "on day 30", "on day 31", "july", "august", "september", "october", "november", "december", "january", "february", "march", "april", "may", "june", "quarter 1", "quarter 2", "quarter 3", "quarter 4", "last year", "this year", "next year", "last quarter", "this quarter", "next quarter", "last month", "this month", "next month", "last week", "this week", "next week", "yesterday", "today", "tomorrow"
                CboValue5.Visible = False
            Case Else
                CboValue5.Visible = True
        End Select
    End Sub
    ''' <summary>
    ''' Applies the same rule to row six, acting on CboValue6.
    ''' </summary>
    Private Sub Cbofilter6_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboFilter6.SelectedIndexChanged
        Dim nombre As String = sender.name
        Dim valor As String = sender.text

        Select Case valor
            Case "on sunday", "on monday", "on tuesday", "on wednesday", "on thursday", "on friday", "on saturday", "on day 1", "on day 2", "on day 3", "on day 4", "on day 5", "on day 6", "on day 7", "on day 8", "on day 9", "on day 10", "on day 11", "on day 12", "on day 13", "on day 14", "on day 15", "on day 16", "on day 17", "on day 18", "on day 19", "on day 20", "on day 21", "on day 22", "on day 23", "on day 24", "on day 25", "on day 26", "on day 27", "on day 28", "on day 29", "on day 30", "on day 31", "july", "august", "september", "october", "november", "december", "january", "february", "march", "april", "may", "june", "quarter 1", "quarter 2", "quarter 3", "quarter 4", "last year", "this year", "next year", "last quarter", "this quarter", "next quarter", "last month", "this month", "next month", "last week", "this week", "next week", "yesterday", "today", "tomorrow"
                CboValue6.Visible = False
            Case Else
                CboValue6.Visible = True
        End Select
    End Sub
End Class
