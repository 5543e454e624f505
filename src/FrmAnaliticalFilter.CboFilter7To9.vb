' Shows or hides a value combo box for each of the filter combo boxes 7, 8 and 9 on this form,
' depending on the phrase picked in the filter. Each handler reads the selected text from its
' sender and compares it against one fixed list of date-period phrases (weekdays, days of month,
' months, quarters and relative periods such as "last week" or "today"). A match hides the paired
' value box CboValue7, CboValue8 or CboValue9, and any other text shows it. The three handlers
' share no state apart from the form's controls, and each one changes only its own value box.
Partial Public Class FrmAnaliticalFilter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs whenever the selected index of CboFilter7 changes, whether the user picks an item or
    ''' code sets SelectedIndex. Typing into an editable combo does not raise this event, so typed
    ''' text does not change CboValue7's visibility here.
    ''' </summary>
    Private Sub Cbofilter7_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboFilter7.SelectedIndexChanged
        ' sender is typed As Object, so this member access and the one below are late-bound and
        ' resolved at run time, which needs Option Strict Off for this file to compile.
        Dim namea As String = sender.name
        ' The selected item's display text is the only input to the decision below. The index is
        ' never used, so two items with the same text always give the same result.
        Dim vcboSelect As String = sender.text
        ' Plain string equality, following the file's Option Compare setting. Under the default
        ' binary comparison, "Today" or "today " does not match "today" and falls through to Case
        ' Else. No two Case strings are the same, so the order of the cases does not change which
        ' branch runs.
        Select Case vcboSelect
            ' The seven weekday phrases each hide the value box. A matched phrase supplies all the
            ' information this filter needs, so no extra value is entered.
            Case "on sunday"
                CboValue7.Visible = False
            Case "on monday"
                CboValue7.Visible = False
            Case "on tuesday"
                CboValue7.Visible = False
            Case "on wednesday"
                CboValue7.Visible = False
            Case "on thursday"
                CboValue7.Visible = False
            Case "on friday"
                CboValue7.Visible = False
            Case "on saturday"
                CboValue7.Visible = False
            ' Days of the month from "on day 1" to "on day 31" are each listed separately. A
            ' phrase for a number outside that range, such as "on day 32", is not listed and would
            ' show the value box.
            Case "on day 1"
                CboValue7.Visible = False
            Case "on day 2"
                CboValue7.Visible = False
            Case "on day 3"
                CboValue7.Visible = False
            Case "on day 4"
                CboValue7.Visible = False
            Case "on day 5"
                CboValue7.Visible = False
            Case "on day 6"
                CboValue7.Visible = False
            Case "on day 7"
                CboValue7.Visible = False
            Case "on day 8"
                CboValue7.Visible = False
            Case "on day 9"
                CboValue7.Visible = False
            Case "on day 10"
                CboValue7.Visible = False
            Case "on day 11"
                CboValue7.Visible = False
            Case "on day 12"
                CboValue7.Visible = False
            Case "on day 13"
                CboValue7.Visible = False
            Case "on day 14"
                CboValue7.Visible = False
            Case "on day 15"
                CboValue7.Visible = False
            Case "on day 16"
                CboValue7.Visible = False
            Case "on day 17"
                CboValue7.Visible = False
            Case "on day 18"
                CboValue7.Visible = False
            Case "on day 19"
                CboValue7.Visible = False
            Case "on day 20"
                CboValue7.Visible = False
            Case "on day 21"
                CboValue7.Visible = False
            Case "on day 22"
                CboValue7.Visible = False
            Case "on day 23"
                CboValue7.Visible = False
            Case "on day 24"
                CboValue7.Visible = False
            Case "on day 25"
                CboValue7.Visible = False
            Case "on day 26"
                CboValue7.Visible = False
            Case "on day 27"
                CboValue7.Visible = False
            Case "on day 28"
                CboValue7.Visible = False
            Case "on day 29"
                CboValue7.Visible = False
            Case "on day 30"
                CboValue7.Visible = False
            Case "on day 31"
                CboValue7.Visible = False
            ' The twelve month names start at July, but that order has no effect because each
            ' string appears only once. For example, "may" hides CboValue7 while "May" does not
            ' under binary comparison.
            Case "july"
                CboValue7.Visible = False
            Case "august"
                CboValue7.Visible = False
            Case "september"
                CboValue7.Visible = False
            Case "october"
                CboValue7.Visible = False
            Case "november"
                CboValue7.Visible = False
            Case "december"
                CboValue7.Visible = False
            Case "january"
                CboValue7.Visible = False
            Case "february"
                CboValue7.Visible = False
            Case "march"
                CboValue7.Visible = False
            Case "april"
                CboValue7.Visible = False
            Case "may"
                CboValue7.Visible = False
            Case "june"
                CboValue7.Visible = False
            ' The four fixed quarters "quarter 1" to "quarter 4". These are different strings from
            ' the relative "last/this/next quarter" phrases further down.
            Case "quarter 1"
                CboValue7.Visible = False
            Case "quarter 2"
                CboValue7.Visible = False
            Case "quarter 3"
                CboValue7.Visible = False
            Case "quarter 4"
                CboValue7.Visible = False
            ' Relative periods: "last", "this" and "next" combined with year, quarter, month and
            ' week, twelve phrases in all, each of which hides the value box.
            Case "last year"
                CboValue7.Visible = False
            Case "this year"
                CboValue7.Visible = False
            Case "next year"
                CboValue7.Visible = False
            Case "last quarter"
                CboValue7.Visible = False
            Case "this quarter"
                CboValue7.Visible = False
            Case "next quarter"
                CboValue7.Visible = False
            Case "last month"
                CboValue7.Visible = False
            Case "this month"
                CboValue7.Visible = False
            Case "next month"
                CboValue7.Visible = False
            Case "last week"
                CboValue7.Visible = False
            Case "this week"
                CboValue7.Visible = False
            Case "next week"
                CboValue7.Visible = False
            ' The last three day-relative phrases. After "tomorrow" the list ends, and everything
            ' not matched so far reaches Case Else.
            Case "yesterday"
                CboValue7.Visible = False
            Case "today"
                CboValue7.Visible = False
            Case "tomorrow"
                CboValue7.Visible = False
            ' Every branch sets Visible explicitly, so the box's state always follows the latest
            ' selection. Picking "today" hides CboValue7, and then picking any unlisted item, such
            ' as a comparison word, shows it again.
            Case Else
                CboValue7.Visible = True
        End Select
    End Sub
    ' SEGMEN 2
    Private Sub Cbofilter8_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboFilter8.SelectedIndexChanged
        ' Same late-bound read of the sender as in the CboFilter7 handler. This handler is wired
        ' only to CboFilter8 through its Handles clause.
        Dim namea As String = sender.name
        ' The selected text of CboFilter8 decides whether CboValue8 is shown. CboValue7 and
        ' CboValue9 are never touched here.
        Dim vcboSelect As String = sender.text
        ' The phrase list below matches the CboFilter7 handler entry for entry and in the same
        ' order. Adding or removing a date phrase for one filter row therefore means editing all
        ' three Select blocks to keep the rows consistent.
        Select Case vcboSelect
            ' Each weekday phrase hides CboValue8, exactly as the matching branch does for
            ' CboValue7.
            Case "on sunday"
                CboValue8.Visible = False
            Case "on monday"
                CboValue8.Visible = False
            Case "on tuesday"
                CboValue8.Visible = False
            Case "on wednesday"
                CboValue8.Visible = False
            Case "on thursday"
                CboValue8.Visible = False
            Case "on friday"
                CboValue8.Visible = False
            Case "on saturday"
                CboValue8.Visible = False
            Case "on day 1"
                CboValue8.Visible = False
            Case "on day 2"
                CboValue8.Visible = False
            Case "on day 3"
                CboValue8.Visible = False
            Case "on day 4"
                CboValue8.Visible = False
            Case "on day 5"
                CboValue8.Visible = False
            Case "on day 6"
                CboValue8.Visible = False
            Case "on day 7"
                CboValue8.Visible = False
            Case "on day 8"
                CboValue8.Visible = False
            Case "on day 9"
                CboValue8.Visible = False
            Case "on day 10"
                CboValue8.Visible = False
            Case "on day 11"
                CboValue8.Visible = False
            Case "on day 12"
                CboValue8.Visible = False
            Case "on day 13"
                CboValue8.Visible = False
            Case "on day 14"
                CboValue8.Visible = False
            Case "on day 15"
                CboValue8.Visible = False
            Case "on day 16"
                CboValue8.Visible = False
            Case "on day 17"
                CboValue8.Visible = False
            Case "on day 18"
                CboValue8.Visible = False
            Case "on day 19"
                CboValue8.Visible = False
            Case "on day 20"
                CboValue8.Visible = False
            Case "on day 21"
                CboValue8.Visible = False
            Case "on day 22"
                CboValue8.Visible = False
            Case "on day 23"
                CboValue8.Visible = False
            Case "on day 24"
                CboValue8.Visible = False
            Case "on day 25"
                CboValue8.Visible = False
            Case "on day 26"
                CboValue8.Visible = False
            Case "on day 27"
                CboValue8.Visible = False
            Case "on day 28"
                CboValue8.Visible = False
            Case "on day 29"
                CboValue8.Visible = False
            Case "on day 30"
                CboValue8.Visible = False
            Case "on day 31"
                CboValue8.Visible = False
            ' The months again start at July. A month picked in CboFilter8 hides CboValue8, for
            ' example "october", and leaves the other two rows unchanged.
            Case "july"
                CboValue8.Visible = False
            Case "august"
                CboValue8.Visible = False
            Case "september"
                CboValue8.Visible = False
            Case "october"
                CboValue8.Visible = False
            Case "november"
                CboValue8.Visible = False
            Case "december"
                CboValue8.Visible = False
            Case "january"
                CboValue8.Visible = False
            Case "february"
                CboValue8.Visible = False
            Case "march"
                CboValue8.Visible = False
            Case "april"
                CboValue8.Visible = False
            Case "may"
                CboValue8.Visible = False
            Case "june"
                CboValue8.Visible = False
            Case "quarter 1"
                CboValue8.Visible = False
            Case "quarter 2"
                CboValue8.Visible = False
            Case "quarter 3"
                CboValue8.Visible = False
            Case "quarter 4"
                CboValue8.Visible = False
            Case "last year"
                CboValue8.Visible = False
            Case "this year"
                CboValue8.Visible = False
            Case "next year"
                CboValue8.Visible = False
            Case "last quarter"
                CboValue8.Visible = False
            Case "this quarter"
                CboValue8.Visible = False
            Case "next quarter"
                CboValue8.Visible = False
            Case "last month"
                CboValue8.Visible = False
            Case "this month"
                CboValue8.Visible = False
            Case "next month"
                CboValue8.Visible = False
            Case "last week"
                CboValue8.Visible = False
            Case "this week"
                CboValue8.Visible = False
            Case "next week"
                CboValue8.Visible = False
            Case "yesterday"
                CboValue8.Visible = False
            Case "today"
                CboValue8.Visible = False
            Case "tomorrow"
                CboValue8.Visible = False
            ' Any text not in the list, including case or spacing variants of listed phrases,
            ' makes CboValue8 visible.
            Case Else
                CboValue8.Visible = True
        End Select
    End Sub
    'segmen3
    Private Sub Cbofilter9_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboFilter9.SelectedIndexChanged
        ' Handler for CboFilter9. Its only effect is on CboValue9, so the three filter rows can be
        ' set independently and in any order.
        Dim namea As String = sender.name
        ' The same text-driven decision as the other two handlers, again resolved late-bound on
        ' the sender object.
        Dim vcboSelect As String = sender.text
        ' The phrase list is identical to those of CboFilter7 and CboFilter8. A phrase missing
        ' here but present in the others would make row 9 show its value box where rows 7 and 8
        ' hide theirs.
        Select Case vcboSelect
            Case "on sunday"
                CboValue9.Visible = False
            Case "on monday"
                CboValue9.Visible = False
            Case "on tuesday"
                CboValue9.Visible = False
            Case "on wednesday"
                CboValue9.Visible = False
            Case "on thursday"
                CboValue9.Visible = False
            Case "on friday"
                CboValue9.Visible = False
            Case "on saturday"
                CboValue9.Visible = False
            Case "on day 1"
                CboValue9.Visible = False
            Case "on day 2"
                CboValue9.Visible = False
            Case "on day 3"
                CboValue9.Visible = False
            Case "on day 4"
                CboValue9.Visible = False
            Case "on day 5"
                CboValue9.Visible = False
            Case "on day 6"
                CboValue9.Visible = False
            Case "on day 7"
                CboValue9.Visible = False
            Case "on day 8"
                CboValue9.Visible = False
            Case "on day 9"
                CboValue9.Visible = False
            Case "on day 10"
                CboValue9.Visible = False
            Case "on day 11"
                CboValue9.Visible = False
            Case "on day 12"
                CboValue9.Visible = False
            Case "on day 13"
                CboValue9.Visible = False
            Case "on day 14"
                CboValue9.Visible = False
            Case "on day 15"
                CboValue9.Visible = False
            Case "on day 16"
                CboValue9.Visible = False
            Case "on day 17"
                CboValue9.Visible = False
            Case "on day 18"
                CboValue9.Visible = False
            Case "on day 19"
                CboValue9.Visible = False
            Case "on day 20"
                CboValue9.Visible = False
            Case "on day 21"
                CboValue9.Visible = False
            Case "on day 22"
                CboValue9.Visible = False
            Case "on day 23"
                CboValue9.Visible = False
            Case "on day 24"
                CboValue9.Visible = False
            Case "on day 25"
                CboValue9.Visible = False
            Case "on day 26"
                CboValue9.Visible = False
            Case "on day 27"
                CboValue9.Visible = False
            Case "on day 28"
                CboValue9.Visible = False
            Case "on day 29"
                CboValue9.Visible = False
            Case "on day 30"
                CboValue9.Visible = False
            Case "on day 31"
                CboValue9.Visible = False
            Case "july"
                CboValue9.Visible = False
            Case "august"
                CboValue9.Visible = False
            Case "september"
                CboValue9.Visible = False
            Case "october"
                CboValue9.Visible = False
            Case "november"
                CboValue9.Visible = False
            Case "december"
                CboValue9.Visible = False
            Case "january"
                CboValue9.Visible = False
            Case "february"
                CboValue9.Visible = False
            Case "march"
                CboValue9.Visible = False
            Case "april"
                CboValue9.Visible = False
            Case "may"
                CboValue9.Visible = False
            Case "june"
                CboValue9.Visible = False
            Case "quarter 1"
                CboValue9.Visible = False
            Case "quarter 2"
                CboValue9.Visible = False
            Case "quarter 3"
                CboValue9.Visible = False
            Case "quarter 4"
                CboValue9.Visible = False
            Case "last year"
                CboValue9.Visible = False
            Case "this year"
                CboValue9.Visible = False
            Case "next year"
                CboValue9.Visible = False
            Case "last quarter"
                CboValue9.Visible = False
            Case "this quarter"
                CboValue9.Visible = False
            Case "next quarter"
                CboValue9.Visible = False
            Case "last month"
                CboValue9.Visible = False
            Case "this month"
                CboValue9.Visible = False
            Case "next month"
                CboValue9.Visible = False
            Case "last week"
                CboValue9.Visible = False
            Case "this week"
                CboValue9.Visible = False
            Case "next week"
                CboValue9.Visible = False
            Case "yesterday"
                CboValue9.Visible = False
            Case "today"
                CboValue9.Visible = False
            Case "tomorrow"
                CboValue9.Visible = False
            ' Default branch for row 9: an unlisted selection shows CboValue9, so a value can be
            ' chosen next to a filter that is not a date period.
            Case Else
                CboValue9.Visible = True
        End Select
    End Sub
End Class
