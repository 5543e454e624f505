' Turns a filter option label chosen on the form into a SQL Server text fragment that follows a
' column expression in a condition. Each label starts with a non-breaking space, ChrW(160), and
' uses the same character between words, so matching is exact and case-sensitive. Comparison
' labels become bare operators. Date labels become an operator plus an expression built on
' getdate(), or a fixed number. Any unlisted text is returned unchanged.
Partial Public Class FrmAnaliticalFilter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the fragment for p1. For example, ChrW(160) &amp; "less" &amp; ChrW(160) &amp;
    ''' "than" yields "&lt;", while the same words joined by ordinary spaces match no case and come
    ''' back as given.
    ''' </summary>
    Private Function DateFilterVal(p1 As String) As String
        ' DATEDIFF(wk,0,getdate()) counts whole weeks since day zero, and adding that many weeks
        ' to day 0 gives the start of the current week. The last DATEADD argument moves that base
        ' date by days, so 7 and 14 land one and two weeks later.
        Dim currentWeek As String = " DATEADD(wk, DATEDIFF(wk,0,getdate()), 0) "

        Dim nextWeek As String = " DATEADD(wk, DATEDIFF(wk,0,getdate()), 7) "
        'lastweek
        Dim lastWeek As String = " DATEADD(wk, DATEDIFF(wk,7,getdate()), 0) "
        'weekAfterNext
        Dim secondNextWeek As String = " DATEADD(wk, DATEDIFF(wk,0,getdate()), 14) "
        Select Case p1
            Case ChrW(160) & "equals"
                Return "="

            Case ChrW(160) & "does" & ChrW(160) & "not" & ChrW(160) & "equals"
                Return "<>"

            Case ChrW(160) & "less" & ChrW(160) & "than"
                Return "<"

            Case ChrW(160) & "less" & ChrW(160) & "than" & ChrW(160) & "or" & ChrW(160) & "equals"
                Return "<="

            Case ChrW(160) & "greater" & ChrW(160) & "than"
                Return ">"

            Case ChrW(160) & "greater" & ChrW(160) & "than" & ChrW(160) & "or" & ChrW(160) & "equals"
                Return ">="

            ' getdate() carries the time of day, and +1 or -1 shifts it by whole days.
            Case ChrW(160) & "tomorrow"
                Return "=(getdate()+1)"

            Case ChrW(160) & "today"
                Return "=(getdate())"

            Case ChrW(160) & "yesterday"
                Return "=(getdate()-1)"

            Case ChrW(160) & "next" & ChrW(160) & "week"
                Return "<= " & nextWeek & " > " & secondNextWeek & ""
            Case ChrW(160) & "this" & ChrW(160) & "week"
                Return "<= " & currentWeek & " > " & nextWeek & ""
            Case ChrW(160) & "last" & ChrW(160) & "week"
                Return ">= " & lastWeek & " > " & currentWeek & ""
            ' The right-hand side here is a number. month() returns 1–12, so in March "next month"
            ' yields "=4". DatePart(q, ...) gives 1–4, and DatePart(year, ...) gives the year.
            Case ChrW(160) & "next" & ChrW(160) & "month"
                Return "=month(DATEADD(month,1,getdate()))"
            Case ChrW(160) & "this" & ChrW(160) & "month"
                Return "=month(getdate())"
            Case ChrW(160) & "last" & ChrW(160) & "month"

                Return "=month(DATEADD(month,-1,getdate()))"

            Case ChrW(160) & "next" & ChrW(160) & "quarter"

                Return "=DatePart(q,DATEADD(quarter,1,getdate()))"
            Case ChrW(160) & "this" & ChrW(160) & "quarter"
                Return "=DatePart(q,getdate())"

            Case ChrW(160) & "last" & ChrW(160) & "quarter"

                Return "=DatePart(q,DATEADD(quarter,-1,getdate()))"

            Case ChrW(160) & "next" & ChrW(160) & "year"
                Return "=DatePart(year,getdate())+1"
            Case ChrW(160) & "this" & ChrW(160) & "year"
                Return "=DatePart(year,getdate())"
            Case ChrW(160) & "last" & ChrW(160) & "year"
                Return "=DatePart(year,getdate())-1"
            ' Fixed quarters and months return plain numbers, so "quarter 1" and "january" both
            ' yield "=1".
            Case ChrW(160) & "quarter" & ChrW(160) & "1"
                Return "=1"
            Case ChrW(160) & "quarter" & ChrW(160) & "2"
                Return "=2"
            Case ChrW(160) & "quarter" & ChrW(160) & "3"
                Return "=3"
            Case ChrW(160) & "quarter" & ChrW(160) & "4"
                Return "=4"
            Case ChrW(160) & "january"
                Return "=1"
            Case ChrW(160) & "february"
                Return "=2"
            Case ChrW(160) & "march"
                Return "=3"
            Case ChrW(160) & "april"
                Return "=4"
            Case ChrW(160) & "may"
                Return "=5"
            Case ChrW(160) & "june"
                Return "=6"
            Case ChrW(160) & "july"
                Return "=7"
            Case ChrW(160) & "august"
                Return "=8"
            Case ChrW(160) & "september"
                Return "=9"
            Case ChrW(160) & "october"
                Return "=10"
            Case ChrW(160) & "november"
                Return "=11"
            Case ChrW(160) & "december"
                Return "=12"
        End Select
        ' Reached for any text not listed above, including labels without the leading ChrW(160).
        Return p1
    End Function

End Class
