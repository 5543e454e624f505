' Keeps the tenth and eleventh filter rows of the analytical filter form consistent, and supplies
' two string helpers used when building filter text. When the user picks an entry in CboFilter10
' or CboFilter11, the matching handler hides the paired value combo (CboValue10 or CboValue11) if
' the entry is one of a fixed set of day, month, quarter or relative-period phrases. For every
' other choice it shows the combo. The two handlers share no state and differ only in which pair
' of controls they touch, so any change to the phrase list must be made in both. ReplaceChars
' strips bracketed type markers from field captions, and NumericFilterVal turns a worded
' comparison into its operator symbol.
Imports System.Data.OleDb

Partial Public Class FrmAnaliticalFilter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs whenever the selection of CboFilter10 changes, including changes made from code.
    ''' Setting its selected index while the form loads therefore also sets the visibility of
    ''' CboValue10.
    ''' </summary>
    Private Sub Cbofilter10_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboFilter10.SelectedIndexChanged
        ' sender is declared As Object, so Name and Text are read through late binding. This needs
        ' Option Strict Off, and it raises a run-time error if the sender has no such members.
        Dim CtlName As String = sender.name
        Dim CtlText As String = sender.text

        ' Each branch compares the whole text with one fixed phrase, and the first match wins.
        ' Every listed phrase leads to the same result, so their order does not change the
        ' outcome. Matching is literal: a phrase with extra spaces, or different capitals under
        ' the default binary comparison, falls through to the Else branch.
        If CtlText = "on sunday" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on monday" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on tuesday" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on wednesday" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on thursday" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on friday" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on saturday" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on day 1" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on day 2" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on day 3" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on day 4" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on day 5" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on day 6" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on day 7" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on day 8" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on day 9" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on day 10" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on day 11" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on day 12" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on day 13" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on day 14" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on day 15" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on day 16" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on day 17" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on day 18" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on day 19" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on day 20" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on day 21" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on day 22" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on day 23" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on day 24" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on day 25" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on day 26" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on day 27" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on day 28" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on day 29" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on day 30" Then
            CboValue10.Visible = False
        ElseIf CtlText = "on day 31" Then
            CboValue10.Visible = False
        ElseIf CtlText = "july" Then
            CboValue10.Visible = False
        ElseIf CtlText = "august" Then
            CboValue10.Visible = False
        ElseIf CtlText = "september" Then
            CboValue10.Visible = False
        ElseIf CtlText = "october" Then
            CboValue10.Visible = False
        ElseIf CtlText = "november" Then
            CboValue10.Visible = False
        ElseIf CtlText = "december" Then
            CboValue10.Visible = False
        ElseIf CtlText = "january" Then
            CboValue10.Visible = False
        ElseIf CtlText = "february" Then
            CboValue10.Visible = False
        ElseIf CtlText = "march" Then
            CboValue10.Visible = False
        ElseIf CtlText = "april" Then
            CboValue10.Visible = False
        ElseIf CtlText = "may" Then
            CboValue10.Visible = False
        ElseIf CtlText = "june" Then
            CboValue10.Visible = False
        ElseIf CtlText = "quarter 1" Then
            CboValue10.Visible = False
        ElseIf CtlText = "quarter 2" Then
            CboValue10.Visible = False
        ElseIf CtlText = "quarter 3" Then
            CboValue10.Visible = False
        ElseIf CtlText = "quarter 4" Then
            CboValue10.Visible = False
        ElseIf CtlText = "last year" Then
            CboValue10.Visible = False
        ElseIf CtlText = "this year" Then
            CboValue10.Visible = False
        ElseIf CtlText = "next year" Then
            CboValue10.Visible = False
        ElseIf CtlText = "last quarter" Then
            CboValue10.Visible = False
        ElseIf CtlText = "this quarter" Then
            CboValue10.Visible = False
        ElseIf CtlText = "next quarter" Then
            CboValue10.Visible = False
        ElseIf CtlText = "last month" Then
            CboValue10.Visible = False
        ElseIf CtlText = "this month" Then
            CboValue10.Visible = False
        ElseIf CtlText = "next month" Then
            CboValue10.Visible = False
        ElseIf CtlText = "last week" Then
            CboValue10.Visible = False
        ElseIf CtlText = "this week" Then
            CboValue10.Visible = False
        ElseIf CtlText = "next week" Then
            CboValue10.Visible = False
        ElseIf CtlText = "yesterday" Then
            CboValue10.Visible = False
        ElseIf CtlText = "today" Then
            CboValue10.Visible = False
        ElseIf CtlText = "tomorrow" Then
            CboValue10.Visible = False
        Else
            CboValue10.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Applies the same rule as the row 10 handler, but to CboFilter11 and CboValue11. The phrase
    ''' list is a separate copy, so adding or removing a phrase in one handler does not affect the
    ''' other.
    ''' </summary>
    Private Sub Cbofilter11_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboFilter11.SelectedIndexChanged
        Dim CtlName As String = sender.name
        ' Like the row 10 handler, this reads the sender late-bound, so a sender without Text
        ' raises a run-time error here.
        Dim CtlText As String = sender.text

        If CtlText = "on sunday" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on monday" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on tuesday" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on wednesday" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on thursday" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on friday" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on saturday" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on day 1" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on day 2" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on day 3" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on day 4" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on day 5" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on day 6" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on day 7" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on day 8" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on day 9" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on day 10" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on day 11" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on day 12" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on day 13" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on day 14" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on day 15" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on day 16" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on day 17" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on day 18" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on day 19" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on day 20" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on day 21" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on day 22" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on day 23" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on day 24" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on day 25" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on day 26" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on day 27" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on day 28" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on day 29" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on day 30" Then
            CboValue11.Visible = False
        ElseIf CtlText = "on day 31" Then
            CboValue11.Visible = False
        ElseIf CtlText = "july" Then
            CboValue11.Visible = False
        ElseIf CtlText = "august" Then
            CboValue11.Visible = False
        ElseIf CtlText = "september" Then
            CboValue11.Visible = False
        ElseIf CtlText = "october" Then
            CboValue11.Visible = False
        ElseIf CtlText = "november" Then
            CboValue11.Visible = False
        ElseIf CtlText = "december" Then
            CboValue11.Visible = False
        ElseIf CtlText = "january" Then
            CboValue11.Visible = False
        ElseIf CtlText = "february" Then
            CboValue11.Visible = False
        ElseIf CtlText = "march" Then
            CboValue11.Visible = False
        ElseIf CtlText = "april" Then
            CboValue11.Visible = False
        ElseIf CtlText = "may" Then
            CboValue11.Visible = False
        ElseIf CtlText = "june" Then
            CboValue11.Visible = False
        ElseIf CtlText = "quarter 1" Then
            CboValue11.Visible = False
        ElseIf CtlText = "quarter 2" Then
            CboValue11.Visible = False
        ElseIf CtlText = "quarter 3" Then
            CboValue11.Visible = False
        ElseIf CtlText = "quarter 4" Then
            CboValue11.Visible = False
        ElseIf CtlText = "last year" Then
            CboValue11.Visible = False
        ElseIf CtlText = "this year" Then
            CboValue11.Visible = False
        ElseIf CtlText = "next year" Then
            CboValue11.Visible = False
        ElseIf CtlText = "last quarter" Then
            CboValue11.Visible = False
        ElseIf CtlText = "this quarter" Then
            CboValue11.Visible = False
        ElseIf CtlText = "next quarter" Then
            CboValue11.Visible = False
        ElseIf CtlText = "last month" Then
            CboValue11.Visible = False
        ElseIf CtlText = "this month" Then
            CboValue11.Visible = False
        ElseIf CtlText = "next month" Then
            CboValue11.Visible = False
        ElseIf CtlText = "last week" Then
            CboValue11.Visible = False
        ElseIf CtlText = "this week" Then
            CboValue11.Visible = False
        ElseIf CtlText = "next week" Then
            CboValue11.Visible = False
        ElseIf CtlText = "yesterday" Then
            CboValue11.Visible = False
        ElseIf CtlText = "today" Then
            CboValue11.Visible = False
        ElseIf CtlText = "tomorrow" Then
            CboValue11.Visible = False
        Else
            CboValue11.Visible = True
        End If
    End Sub

    Private Sub FillValueComboBox(ByVal Type As String, ByVal idx As Integer, ByVal fldname As String)

    End Sub

    ''' <summary>
    ''' Removes every occurrence of the four suffixes " (N)", " (C)", " (D)" and " (S)", each with
    ''' its leading space, from a field caption. For example, "Order Date (D)" becomes "Order Date",
    ''' while "Total(N)" without the space is returned unchanged.
    ''' </summary>
    Function ReplaceChars(fldname As String) As String
        ' Each replacement works on the result of the previous one, and the order of the four does
        ' not matter because they cannot overlap. A Nothing argument raises NullReferenceException
        ' at this first call.
        fldname = fldname.Replace(" (N)", "")
        fldname = fldname.Replace(" (C)", "")
        fldname = fldname.Replace(" (D)", "")
        fldname = fldname.Replace(" (S)", "")
        Return fldname.ToString
    End Function

    ''' <summary>
    ''' Translates a worded comparison from a filter combo into its operator symbol. For example,
    ''' "less than or equals" gives "&lt;=" and "does not equals" gives "&lt;&gt;".
    ''' </summary>
    Function NumericFilterVal(Filter As String) As String
        ' Select Case compares the whole string, so the phrase must match a Case label exactly.
        ' That includes the wording "does not equals", which is not the same as "does not equal".
        Select Case Filter
            Case "equals"
                Return "="
            Case "does not equals"
                Return "<>"
            Case "less than"
                Return "<"
            Case "less than or equals"
                Return "<="
            Case "greater than"
                Return ">"
            Case "greater than or equals"
                Return ">="
            ' A phrase that is not listed, such as "this month", is returned unchanged instead of
            ' raising an error. Callers therefore receive the original text and must handle
            ' results that are not operators themselves.
            Case Else
                Return Filter
        End Select
    End Function
End Class
