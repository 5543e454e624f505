' Shows or hides the value box of each of three filter rows on the form, depending on the
' condition chosen in that row. Each of the three SelectedIndexChanged handlers reads its filter
' list's current text by late binding and compares it by whole-string equality against the same
' fixed set of relative-date condition texts. It then sets only the Visible property of the value
' box paired with that list. A choice in one row changes only that row's box. Each handler decides
' from the current text alone, so the earlier selection has no effect on the result.
Partial Public Class FrmAnaliticalFilter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Hides CboValue1 when CboFilter1 shows one of 69 relative-date conditions and shows it for
    ''' anything else. The 69 are 7 weekdays, 31 days of the month, 12 months, 4 quarters, 12
    ''' last/this/next year, quarter, month or week, and yesterday, today and tomorrow. Visible is
    ''' set on every change in both directions, so going back from a date condition to another
    ''' condition brings the box back.
    ''' </summary>
    Private Sub CboFilter1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboFilter1.SelectedIndexChanged
        ' The handler runs on every change of SelectedIndex, whether the user picks an item or
        ' code sets SelectedIndex or SelectedItem. Filling or resetting the list in code can
        ' therefore set CboValue1's visibility before the user touches it.
        Dim sender2 As String = sender.name
        ' sender is typed Object, so .text is resolved by late binding at run time, which compiles
        ' only with Option Strict Off. The Handles clause names only CboFilter1, so sender here is
        ' always that list.
        Dim sender3 As String = sender.text
        ' The = comparison follows the file's Option Compare setting. Under the default Binary
        ' setting it is exact and case-sensitive, so "On Sunday" or "on sunday " with a trailing
        ' space falls to the Else branch and leaves the box shown. Item texts in CboFilter1 must
        ' match these literals character for character.
        If sender3 = "on sunday" Then
            ' The If/ElseIf chain stops at the first equal literal. Every matched branch does the
            ' same thing, so the order of the tests changes only how many comparisons run, not the
            ' result. The whole string must match, so a prefix does not count: "on day 10" is not
            ' equal to "on day 1" and is matched only further down.
            CboValue1.Visible = False
        ElseIf sender3 = "on monday" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on tuesday" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on wednesday" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on thursday" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on friday" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on saturday" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on day 1" Then
            ' Days 1 to 31 are listed with no reference to any month, so "on day 31" hides the box
            ' exactly as "on day 5" does. Whether a chosen month has that day is not checked here.
            CboValue1.Visible = False
        ElseIf sender3 = "on day 2" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on day 3" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on day 4" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on day 5" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on day 6" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on day 7" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on day 8" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on day 9" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on day 10" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on day 11" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on day 12" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on day 13" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on day 14" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on day 15" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on day 16" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on day 17" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on day 18" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on day 19" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on day 20" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on day 21" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on day 22" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on day 23" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on day 24" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on day 25" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on day 26" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on day 27" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on day 28" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on day 29" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on day 30" Then
            CboValue1.Visible = False
        ElseIf sender3 = "on day 31" Then
            ' This is the highest day literal. Text such as "on day 32" or "on day 0" matches
            ' nothing, so it falls to the Else branch and the box is shown.
            CboValue1.Visible = False
        ElseIf sender3 = "july" Then
            ' The months are tested from July to June. That order has no effect on the outcome:
            ' "june" is reached after 49 failed comparisons (7 weekdays, 31 days, 11 months) and
            ' still hides the box.
            CboValue1.Visible = False
        ElseIf sender3 = "august" Then
            CboValue1.Visible = False
        ElseIf sender3 = "september" Then
            CboValue1.Visible = False
        ElseIf sender3 = "october" Then
            CboValue1.Visible = False
        ElseIf sender3 = "november" Then
            CboValue1.Visible = False
        ElseIf sender3 = "december" Then
            CboValue1.Visible = False
        ElseIf sender3 = "january" Then
            CboValue1.Visible = False
        ElseIf sender3 = "february" Then
            CboValue1.Visible = False
        ElseIf sender3 = "march" Then
            CboValue1.Visible = False
        ElseIf sender3 = "april" Then
            CboValue1.Visible = False
        ElseIf sender3 = "may" Then
            CboValue1.Visible = False
        ElseIf sender3 = "june" Then
            CboValue1.Visible = False
        ElseIf sender3 = "quarter 1" Then
            ' The numbered quarters are separate literals from the relative ones below. "quarter
            ' 1" and "this quarter" are different strings, and each needs its own branch to hide
            ' the box.
            CboValue1.Visible = False
        ElseIf sender3 = "quarter 2" Then
            CboValue1.Visible = False
        ElseIf sender3 = "quarter 3" Then
            CboValue1.Visible = False
        ElseIf sender3 = "quarter 4" Then
            CboValue1.Visible = False
        ElseIf sender3 = "last year" Then
            ' The last/this/next literals cover year, quarter, month and week, twelve in all. Any
            ' other wording for a relative period is not among them and would leave the box shown.
            CboValue1.Visible = False
        ElseIf sender3 = "this year" Then
            CboValue1.Visible = False
        ElseIf sender3 = "next year" Then
            CboValue1.Visible = False
        ElseIf sender3 = "last quarter" Then
            CboValue1.Visible = False
        ElseIf sender3 = "this quarter" Then
            CboValue1.Visible = False
        ElseIf sender3 = "next quarter" Then
            CboValue1.Visible = False
        ElseIf sender3 = "last month" Then
            CboValue1.Visible = False
        ElseIf sender3 = "this month" Then
            CboValue1.Visible = False
        ElseIf sender3 = "next month" Then
            CboValue1.Visible = False
        ElseIf sender3 = "last week" Then
            CboValue1.Visible = False
        ElseIf sender3 = "this week" Then
            CboValue1.Visible = False
        ElseIf sender3 = "next week" Then
            CboValue1.Visible = False
        ElseIf sender3 = "yesterday" Then
            ' Yesterday, today and tomorrow close the list. Unlisted or empty text goes through
            ' all 69 comparisons before the Else branch runs.
            CboValue1.Visible = False
        ElseIf sender3 = "today" Then
            CboValue1.Visible = False
        ElseIf sender3 = "tomorrow" Then
            ' Setting Visible to False takes the box out of view and out of tab navigation, but it
            ' stays a member of the form. Code elsewhere that reads CboValue1 still reaches it.
            CboValue1.Visible = False
        Else
            ' Reached for empty text as well as any unlisted condition. Either branch changes only
            ' Visible, so the value box keeps whatever text or selection it had while it was
            ' hidden.
            CboValue1.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Same rule as the CboFilter1 handler, applied to CboFilter2 and CboValue2. The three literal
    ''' lists are kept identical by hand, and a condition added to only one of them would hide the
    ''' value box in that filter row alone.
    ''' </summary>
    Private Sub Cbofilter2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboFilter2.SelectedIndexChanged
        ' Runs for each change of CboFilter2's selected index, including changes made from code.
        ' Setting its SelectedIndex while the form is being prepared therefore also decides
        ' CboValue2's visibility.
        Dim sender2 As String = sender.name
        ' Late-bound as in the first handler. The Handles clause makes sender always CboFilter2
        ' here.
        Dim sender3 As String = sender.text
        ' Same exact-text matching as for CboFilter1, so the items of CboFilter2 must carry these
        ' literals unchanged.
        If sender3 = "on sunday" Then
            ' The first equal literal ends the chain, as in the first handler. A selection here
            ' sets CboValue2 only, so rows 1 and 3 keep whatever visibility they already had.
            CboValue2.Visible = False
        ElseIf sender3 = "on monday" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on tuesday" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on wednesday" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on thursday" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on friday" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on saturday" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on day 1" Then
            ' Day numbers are matched as text with no month attached, so all thirty-one hide
            ' CboValue2 alike.
            CboValue2.Visible = False
        ElseIf sender3 = "on day 2" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on day 3" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on day 4" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on day 5" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on day 6" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on day 7" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on day 8" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on day 9" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on day 10" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on day 11" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on day 12" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on day 13" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on day 14" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on day 15" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on day 16" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on day 17" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on day 18" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on day 19" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on day 20" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on day 21" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on day 22" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on day 23" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on day 24" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on day 25" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on day 26" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on day 27" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on day 28" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on day 29" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on day 30" Then
            CboValue2.Visible = False
        ElseIf sender3 = "on day 31" Then
            ' "on day 31" is the last day literal. Any other day number falls to the Else branch
            ' and shows CboValue2.
            CboValue2.Visible = False
        ElseIf sender3 = "july" Then
            ' The months run from July to June here too. Since each branch only hides the box,
            ' adding or moving a month changes how many tests run, not the result.
            CboValue2.Visible = False
        ElseIf sender3 = "august" Then
            CboValue2.Visible = False
        ElseIf sender3 = "september" Then
            CboValue2.Visible = False
        ElseIf sender3 = "october" Then
            CboValue2.Visible = False
        ElseIf sender3 = "november" Then
            CboValue2.Visible = False
        ElseIf sender3 = "december" Then
            CboValue2.Visible = False
        ElseIf sender3 = "january" Then
            CboValue2.Visible = False
        ElseIf sender3 = "february" Then
            CboValue2.Visible = False
        ElseIf sender3 = "march" Then
            CboValue2.Visible = False
        ElseIf sender3 = "april" Then
            CboValue2.Visible = False
        ElseIf sender3 = "may" Then
            CboValue2.Visible = False
        ElseIf sender3 = "june" Then
            CboValue2.Visible = False
        ElseIf sender3 = "quarter 1" Then
            CboValue2.Visible = False
        ElseIf sender3 = "quarter 2" Then
            CboValue2.Visible = False
        ElseIf sender3 = "quarter 3" Then
            CboValue2.Visible = False
        ElseIf sender3 = "quarter 4" Then
            CboValue2.Visible = False
        ElseIf sender3 = "last year" Then
            ' These are the same twelve last/this/next literals as in the first row. For each of
            ' them, rows 1 and 2 behave alike only if both lists still contain that literal.
            CboValue2.Visible = False
        ElseIf sender3 = "this year" Then
            CboValue2.Visible = False
        ElseIf sender3 = "next year" Then
            CboValue2.Visible = False
        ElseIf sender3 = "last quarter" Then
            CboValue2.Visible = False
        ElseIf sender3 = "this quarter" Then
            CboValue2.Visible = False
        ElseIf sender3 = "next quarter" Then
            CboValue2.Visible = False
        ElseIf sender3 = "last month" Then
            CboValue2.Visible = False
        ElseIf sender3 = "this month" Then
            CboValue2.Visible = False
        ElseIf sender3 = "next month" Then
            CboValue2.Visible = False
        ElseIf sender3 = "last week" Then
            CboValue2.Visible = False
        ElseIf sender3 = "this week" Then
            CboValue2.Visible = False
        ElseIf sender3 = "next week" Then
            CboValue2.Visible = False
        ElseIf sender3 = "yesterday" Then
            CboValue2.Visible = False
        ElseIf sender3 = "today" Then
            CboValue2.Visible = False
        ElseIf sender3 = "tomorrow" Then
            ' "tomorrow" is the 69th and last test. Text that fails it reaches the Else branch
            ' below.
            CboValue2.Visible = False
        Else
            ' Shown for empty text and any condition not listed above. Hiding never cleared the
            ' box, so its earlier value shows again.
            CboValue2.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Same rule for CboFilter3 and CboValue3. Keep this list in step with the other two handlers.
    ''' </summary>
    Private Sub Cbofilter3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboFilter3.SelectedIndexChanged
        ' Name is read by late binding here as in the other handlers. The visibility decision
        ' below rests only on the Text value read next.
        Dim sender2 As String = sender.name
        ' sender is always CboFilter3 here, and .text is late-bound as in the other handlers.
        Dim sender3 As String = sender.text
        ' Worked example: choosing "this week" fails 64 tests (7 weekdays, 31 days, 12 months, 4
        ' quarters, then ten last/this/next literals) and hides CboValue3 at the 65th. Any
        ' unlisted text fails all 69 and shows the box.
        If sender3 = "on sunday" Then
            ' Weekday literals come first, so a weekday choice is settled within the first seven
            ' comparisons.
            CboValue3.Visible = False
        ElseIf sender3 = "on monday" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on tuesday" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on wednesday" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on thursday" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on friday" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on saturday" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on day 1" Then
            ' Days 1 to 31 follow, matched as whole strings. "on day 3" does not catch "on day 30"
            ' or "on day 31", which have their own branches.
            CboValue3.Visible = False
        ElseIf sender3 = "on day 2" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on day 3" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on day 4" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on day 5" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on day 6" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on day 7" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on day 8" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on day 9" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on day 10" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on day 11" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on day 12" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on day 13" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on day 14" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on day 15" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on day 16" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on day 17" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on day 18" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on day 19" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on day 20" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on day 21" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on day 22" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on day 23" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on day 24" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on day 25" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on day 26" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on day 27" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on day 28" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on day 29" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on day 30" Then
            CboValue3.Visible = False
        ElseIf sender3 = "on day 31" Then
            ' This is the last day literal in this row. Day text outside 1 to 31 has no branch and
            ' leaves CboValue3 visible.
            CboValue3.Visible = False
        ElseIf sender3 = "july" Then
            ' The month names are compared in lower case under the same exact matching, so the
            ' items in CboFilter3 must use these lower-case spellings to hide the box.
            CboValue3.Visible = False
        ElseIf sender3 = "august" Then
            CboValue3.Visible = False
        ElseIf sender3 = "september" Then
            CboValue3.Visible = False
        ElseIf sender3 = "october" Then
            CboValue3.Visible = False
        ElseIf sender3 = "november" Then
            CboValue3.Visible = False
        ElseIf sender3 = "december" Then
            CboValue3.Visible = False
        ElseIf sender3 = "january" Then
            CboValue3.Visible = False
        ElseIf sender3 = "february" Then
            CboValue3.Visible = False
        ElseIf sender3 = "march" Then
            CboValue3.Visible = False
        ElseIf sender3 = "april" Then
            CboValue3.Visible = False
        ElseIf sender3 = "may" Then
            CboValue3.Visible = False
        ElseIf sender3 = "june" Then
            CboValue3.Visible = False
        ElseIf sender3 = "quarter 1" Then
            CboValue3.Visible = False
        ElseIf sender3 = "quarter 2" Then
            CboValue3.Visible = False
        ElseIf sender3 = "quarter 3" Then
            CboValue3.Visible = False
        ElseIf sender3 = "quarter 4" Then
            CboValue3.Visible = False
        ElseIf sender3 = "last year" Then
            ' The relative-period group follows the four numbered quarters. Each of the twelve
            ' literals hides CboValue3 on its own branch.
            CboValue3.Visible = False
        ElseIf sender3 = "this year" Then
            CboValue3.Visible = False
        ElseIf sender3 = "next year" Then
            CboValue3.Visible = False
        ElseIf sender3 = "last quarter" Then
            CboValue3.Visible = False
        ElseIf sender3 = "this quarter" Then
            CboValue3.Visible = False
        ElseIf sender3 = "next quarter" Then
            CboValue3.Visible = False
        ElseIf sender3 = "last month" Then
            CboValue3.Visible = False
        ElseIf sender3 = "this month" Then
            CboValue3.Visible = False
        ElseIf sender3 = "next month" Then
            CboValue3.Visible = False
        ElseIf sender3 = "last week" Then
            CboValue3.Visible = False
        ElseIf sender3 = "this week" Then
            CboValue3.Visible = False
        ElseIf sender3 = "next week" Then
            CboValue3.Visible = False
        ElseIf sender3 = "yesterday" Then
            ' "today" is compared only after 67 earlier literals have failed. The outcome is the
            ' same as for any other listed condition.
            CboValue3.Visible = False
        ElseIf sender3 = "today" Then
            CboValue3.Visible = False
        ElseIf sender3 = "tomorrow" Then
            ' This is the final listed condition. Removing it from this chain but not from the
            ' other two would make "tomorrow" show the box in row 3 only.
            CboValue3.Visible = False
        Else
            ' Shown for empty text and any unlisted condition, with whatever value the box held
            ' before it was hidden.
            CboValue3.Visible = True
        End If
    End Sub
End Class
