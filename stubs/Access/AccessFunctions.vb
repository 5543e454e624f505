' Part of the stand-in for the ACE OLE DB provider (see OleDbConnection.vb): the Access SQL
' functions that SQLite lacks, registered as acc('name', args...) and the aggregates First, Last,
' StDev, Var as accagg('name', x). Dates are kept as 'yyyy-MM-dd HH:mm:ss' text; a number where a
' date is expected counts days from 30 Dec 1899 as Access does. The work is handed to Mono's
' Visual Basic runtime (DateDiff, DateAdd, DatePart, Val, InStr ...).
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Text
Imports Mono.Data.Sqlite

Namespace AccessStub

    Friend NotInheritable Class AccessFunctions

        Private Shared _registered As Boolean
        Private Shared ReadOnly Iso As String() = {"yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-ddTHH:mm:ss.FFFFFFF"}
        Private Shared ReadOnly Us As CultureInfo = CultureInfo.GetCultureInfo("en-US")

        Public Shared Sub Register()
            SyncLock Iso
                If _registered Then Return
                SqliteFunction.RegisterFunction(GetType(AccScalar))
                SqliteFunction.RegisterFunction(GetType(AccAggregate))
                _registered = True
            End SyncLock
        End Sub

        Public Shared Function DateText(d As DateTime) As String
            Return d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        End Function

        ''' <summary>A date from a stored or typed value; literal = only the forms an Access #...#
        ''' literal takes (US order or ISO).</summary>
        Public Shared Function ToDate(o As Object, Optional literal As Boolean = False) As DateTime?
            If o Is Nothing OrElse TypeOf o Is DBNull Then Return Nothing
            If TypeOf o Is DateTime Then Return CType(o, DateTime)
            If TypeOf o Is Long OrElse TypeOf o Is Double OrElse TypeOf o Is Integer OrElse TypeOf o Is Decimal Then
                Dim v = Convert.ToDouble(o)
                If v > -657435 AndAlso v < 2958466 Then Return DateTime.FromOADate(v)
                Return Nothing
            End If
            Dim s = Convert.ToString(o, CultureInfo.InvariantCulture).Trim()
            If s.Length = 0 Then Return Nothing
            Dim d As DateTime
            If DateTime.TryParseExact(s, Iso, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
            If literal Then
                If Not Char.IsDigit(s(0)) Then Return Nothing
                If DateTime.TryParse(s, Us, DateTimeStyles.None, d) Then Return d
                Return Nothing
            End If
            If DateTime.TryParse(s, CultureInfo.CurrentCulture, DateTimeStyles.None, d) Then Return d
            If DateTime.TryParse(s, Us, DateTimeStyles.None, d) Then Return d
            Return Nothing
        End Function

        Public Shared Function ToNum(o As Object) As Double?
            If o Is Nothing OrElse TypeOf o Is DBNull Then Return Nothing
            If TypeOf o Is String Then
                Dim s = CStr(o).Trim()
                Dim v As Double
                If Double.TryParse(s, NumberStyles.Any, CultureInfo.InvariantCulture, v) Then Return v
                If Double.TryParse(s, NumberStyles.Any, CultureInfo.CurrentCulture, v) Then Return v
                Dim d = ToDate(s)
                If d.HasValue Then Return d.Value.ToOADate()
                Return Nothing
            End If
            If TypeOf o Is Boolean Then Return If(CBool(o), 1, 0)
            If TypeOf o Is DateTime Then Return CType(o, DateTime).ToOADate()
            Try
                Return Convert.ToDouble(o, CultureInfo.InvariantCulture)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Private Shared Function Bool(b As Boolean) As Object
            Return If(b, 1L, 0L)
        End Function

        Private Shared Function Num(d As Double) As Object
            If d = Math.Floor(d) AndAlso Math.Abs(d) < 9.0E+15 Then Return CLng(d)
            Return d
        End Function

        Private Shared Function Str(o As Object) As String
            If TypeOf o Is Double Then Return CDbl(o).ToString("R", CultureInfo.InvariantCulture)
            Return Convert.ToString(o, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>Evaluates one Access function; Null in gives Null out, as in Access.</summary>
        Public Shared Function Eval(name As String, a As Object()) As Object
            Dim n = a.Length
            Select Case name
                Case "now" : Return DateText(DateTime.Now)
                Case "date" : Return DateText(DateTime.Today)
                Case "time" : Return DateText(New DateTime(1899, 12, 30) + DateTime.Now.TimeOfDay)
                Case "isnull" : Return Bool(n = 0 OrElse TypeOf a(0) Is DBNull)
                Case "nz" : Return If(TypeOf a(0) Is DBNull, If(n > 1, a(1), ""), a(0))
                Case "isnumeric" : Return Bool(TypeOf a(0) Is Long OrElse TypeOf a(0) Is Double OrElse (TypeOf a(0) Is String AndAlso Double.TryParse(CStr(a(0)), NumberStyles.Any, CultureInfo.CurrentCulture, 0.0)))
                Case "isdate" : Return Bool(TypeOf a(0) Is String AndAlso ToDate(a(0)).HasValue)
                Case "switch"
                    For k = 0 To n - 2 Step 2
                        Dim c = ToNum(a(k))
                        If c.HasValue AndAlso c.Value <> 0 Then Return a(k + 1)
                    Next
                    Return DBNull.Value
                Case "choose"
                    Dim k = ToNum(a(0))
                    If Not k.HasValue OrElse CInt(Math.Floor(k.Value)) < 1 OrElse CInt(Math.Floor(k.Value)) >= n Then Return DBNull.Value
                    Return a(CInt(Math.Floor(k.Value)))
                Case "concat"
                    Dim sb As New StringBuilder()
                    Dim any = False
                    For Each v In a
                        If Not TypeOf v Is DBNull Then sb.Append(Str(v)) : any = True
                    Next
                    Return If(any, CObj(sb.ToString()), DBNull.Value)
                Case "format" : Return If(TypeOf a(0) Is DBNull, DBNull.Value, FormatValue(a(0), If(n > 1 AndAlso Not TypeOf a(1) Is DBNull, CStr(a(1)), "")))
            End Select
            For Each v In a
                If TypeOf v Is DBNull Then Return DBNull.Value
            Next
            Select Case name
                Case "year", "month", "day", "hour", "minute", "second", "weekday", "datevalue", "timevalue", "cdate", "monthname", "weekdayname"
                    If name = "monthname" OrElse name = "weekdayname" Then
                        Dim k = CInt(ToNum(a(0)).GetValueOrDefault())
                        Dim abbr = n > 1 AndAlso ToNum(a(1)).GetValueOrDefault() <> 0
                        Return If(name = "monthname", DateAndTime.MonthName(k, abbr), DateAndTime.WeekdayName(k, abbr))
                    End If
                    Dim d = ToDate(a(0))
                    If Not d.HasValue Then Return DBNull.Value
                    Select Case name
                        Case "year" : Return CLng(d.Value.Year)
                        Case "month" : Return CLng(d.Value.Month)
                        Case "day" : Return CLng(d.Value.Day)
                        Case "hour" : Return CLng(d.Value.Hour)
                        Case "minute" : Return CLng(d.Value.Minute)
                        Case "second" : Return CLng(d.Value.Second)
                        Case "weekday" : Return CLng(DateAndTime.Weekday(d.Value, If(n > 1, CType(CInt(ToNum(a(1)).GetValueOrDefault(1)), FirstDayOfWeek), FirstDayOfWeek.Sunday)))
                        Case "datevalue" : Return DateText(d.Value.Date)
                        Case "timevalue" : Return DateText(New DateTime(1899, 12, 30) + d.Value.TimeOfDay)
                        Case Else : Return DateText(d.Value)
                    End Select
                Case "datepart"
                    Dim d = ToDate(a(1))
                    If Not d.HasValue Then Return DBNull.Value
                    ' Only the interval and the date are read. The optional firstdayofweek and
                    ' firstweekofyear arguments of Access's DatePart are ignored here, so weeks
                    ' always start on Sunday.
                    Return CLng(DateAndTime.DatePart(CStr(a(0)), d.Value))
                Case "dateadd"
                    Dim d = ToDate(a(2))
                    If Not d.HasValue Then Return DBNull.Value
                    Return DateText(DateAndTime.DateAdd(CStr(a(0)), ToNum(a(1)).GetValueOrDefault(), d.Value))
                Case "datediff"
                    Dim d1 = ToDate(a(1)), d2 = ToDate(a(2))
                    If Not d1.HasValue OrElse Not d2.HasValue Then Return DBNull.Value
                    ' Extra firstdayofweek and firstweekofyear arguments are ignored, as in
                    ' datepart. Access's DateDiff uses them when it counts weeks.
                    Return DateAndTime.DateDiff(CStr(a(0)), d1.Value, d2.Value)
                Case "dateserial"
                    ' Years are taken as given, so a year of 99 stays year 99, where Access maps
                    ' two-digit years into the 1900s or 2000s. Months and days past their range
                    ' still roll over: month 13 of one year gives January of the next.
                    Dim d = New DateTime(CInt(ToNum(a(0))), 1, 1).AddMonths(CInt(ToNum(a(1))) - 1).AddDays(CInt(ToNum(a(2))) - 1)
                    Return DateText(d)
                Case "len" : Return CLng(Str(a(0)).Length)
                Case "left" : Return Strings.Left(Str(a(0)), CInt(ToNum(a(1))))
                Case "right" : Return Strings.Right(Str(a(0)), CInt(ToNum(a(1))))
                Case "mid" : Return If(n > 2, Strings.Mid(Str(a(0)), CInt(ToNum(a(1))), CInt(ToNum(a(2)))), Strings.Mid(Str(a(0)), CInt(ToNum(a(1)))))
                Case "ucase" : Return Str(a(0)).ToUpper()
                Case "lcase" : Return Str(a(0)).ToLower()
                Case "instr"
                    If n >= 3 AndAlso Not TypeOf a(0) Is String Then
                        Return CLng(Strings.InStr(CInt(ToNum(a(0))), Str(a(1)), Str(a(2)), If(n > 3 AndAlso ToNum(a(3)).GetValueOrDefault() = 0, CompareMethod.Binary, CompareMethod.Text)))
                    End If
                    Return CLng(Strings.InStr(Str(a(0)), Str(a(1)), CompareMethod.Text))
                Case "space" : Return New String(" "c, CInt(ToNum(a(0))))
                ' An empty text argument gives spaces here, because a space is appended before the
                ' first character is taken. Access raises an error for an empty character
                ' argument.
                Case "string" : Return New String(If(TypeOf a(1) Is String, CStr(a(1)) & " ", ChrW(CInt(ToNum(a(1))))).Chars(0), CInt(ToNum(a(0))))
                Case "strreverse" : Return Strings.StrReverse(Str(a(0)))
                Case "asc" : Return CLng(AscW(Str(a(0))))
                Case "chr" : Return ChrW(CInt(ToNum(a(0)))).ToString()
                Case "str" : Return Conversion.Str(ToNum(a(0)).GetValueOrDefault())
                Case "val" : Return Num(Conversion.Val(Str(a(0))))
                Case "cstr" : Return Str(a(0))
                Case "cdbl", "csng", "ccur"
                    Dim v = ToNum(a(0))
                    If Not v.HasValue Then Throw New InvalidCastException("Data type mismatch in criteria expression.")
                    ' The value comes back as a plain Double. csng is not narrowed to single
                    ' precision, and ccur is not rounded to four decimal places as Access does.
                    Return v.Value
                Case "cint", "clng", "cbyte"
                    Dim v = ToNum(a(0))
                    If Not v.HasValue Then Throw New InvalidCastException("Data type mismatch in criteria expression.")
                    ' There is no range check, because cint, clng and cbyte all give a 64-bit
                    ' integer. For example, 300 passes cbyte and 70000 passes cint, where Access
                    ' raises an overflow.
                    Return CLng(Math.Round(v.Value, MidpointRounding.ToEven))
                Case "cbool"
                    ' Text that is not a number counts as 0 here. So cbool('True') gives 0, where
                    ' Access gives True, and Access raises a type mismatch for other text.
                    Return Bool(ToNum(a(0)).GetValueOrDefault() <> 0)
                Case "int", "fix", "sgn", "sqr", "round"
                    Dim v = ToNum(a(0))
                    If Not v.HasValue Then Return DBNull.Value
                    Select Case name
                        Case "int" : Return Num(Math.Floor(v.Value))
                        Case "fix" : Return Num(Math.Truncate(v.Value))
                        Case "sgn" : Return CLng(Math.Sign(v.Value))
                        ' A negative argument gives NaN here, where Access raises an invalid
                        ' procedure call.
                        Case "sqr" : Return Math.Sqrt(v.Value)
                        Case Else : Return Math.Round(v.Value, If(n > 1, CInt(ToNum(a(1)).GetValueOrDefault()), 0), MidpointRounding.ToEven)
                    End Select
            End Select
            Throw New NotSupportedException("Undefined function '" & name & "' in expression.")
        End Function

        ' ---------------------------------------------------------------- Format

        Private Shared ReadOnly DateLetters As String = "dmyhnsqwDMYHNSQW"

        Public Shared Function FormatValue(v As Object, fmt As String) As String
            Select Case fmt.ToLowerInvariant()
                Case "" : Return If(TypeOf v Is Double, CDbl(v).ToString(CultureInfo.CurrentCulture), Str(v))
                Case "general number", "currency", "fixed", "standard", "percent", "scientific", "yes/no", "true/false", "on/off"
                    Dim x = ToNum(v)
                    Return If(x.HasValue, Strings.Format(x.Value, fmt), Str(v))
                Case "general date", "long date", "medium date", "short date", "long time", "medium time", "short time"
                    Dim d = ToDate(v)
                    Return If(d.HasValue, Strings.Format(d.Value, fmt), Str(v))
            End Select
            Dim isDateFormat = False
            Dim quoted = False
            For Each ch In fmt
                If ch = """"c Then quoted = Not quoted
                If Not quoted AndAlso DateLetters.IndexOf(ch) >= 0 Then isDateFormat = True : Exit For
            Next
            If isDateFormat Then
                Dim d = ToDate(v)
                If Not d.HasValue Then Return Str(v)
                Return FormatDate(d.Value, fmt)
            End If
            Dim num = ToNum(v)
            If Not num.HasValue Then Return Str(v)
            ' Custom numeric patterns go through .NET formatting with the invariant culture, so
            ' separators are always '.' and ','. Access follows the regional settings instead.
            ' Text codes such as @, < and > are never applied, because text that is not a number
            ' comes back unchanged.
            Return num.Value.ToString(fmt, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>Access date format codes (d, m, y, h, n, s, q, w, AM/PM, "text", \c) to text.</summary>
        Private Shared Function FormatDate(d As DateTime, fmt As String) As String
            Dim sb As New StringBuilder()
            Dim ampm = fmt.IndexOf("AM/PM", StringComparison.OrdinalIgnoreCase) >= 0 OrElse fmt.IndexOf("A/P", StringComparison.OrdinalIgnoreCase) >= 0
            Dim lastWasHour = False
            Dim inv = CultureInfo.InvariantCulture
            Dim i = 0
            While i < fmt.Length
                Dim c = fmt(i)
                If c = """"c Then
                    Dim e = fmt.IndexOf(""""c, i + 1)
                    If e < 0 Then e = fmt.Length
                    sb.Append(fmt, i + 1, e - i - 1)
                    i = e + 1
                    Continue While
                End If
                If c = "\"c AndAlso i + 1 < fmt.Length Then sb.Append(fmt(i + 1)) : i += 2 : Continue While
                ' The marker is always written in capitals. Access writes am/pm and a/p in lower
                ' case when the format spells them that way.
                If String.Compare(fmt, i, "AM/PM", 0, 5, StringComparison.OrdinalIgnoreCase) = 0 Then
                    sb.Append(If(d.Hour < 12, "AM", "PM")) : i += 5 : Continue While
                End If
                If String.Compare(fmt, i, "A/P", 0, 3, StringComparison.OrdinalIgnoreCase) = 0 Then
                    sb.Append(If(d.Hour < 12, "A", "P")) : i += 3 : Continue While
                End If
                Dim lc = Char.ToLowerInvariant(c)
                ' Letters outside DateLetters are copied as they are. This includes t and c, which
                ' Access reads as the system time format and the general date.
                If DateLetters.IndexOf(c) < 0 Then sb.Append(c) : i += 1 : Continue While
                Dim run = 1
                While i + run < fmt.Length AndAlso Char.ToLowerInvariant(fmt(i + run)) = lc
                    run += 1
                End While
                Dim hour12 = If(d.Hour Mod 12 = 0, 12, d.Hour Mod 12)
                Select Case lc
                    Case "d"c
                        Select Case run
                            Case 1 : sb.Append(d.Day)
                            Case 2 : sb.Append(d.ToString("dd", inv))
                            ' Day and month names use the invariant culture, so they are always
                            ' English. Access takes them from the regional settings.
                            Case 3 : sb.Append(d.ToString("ddd", inv))
                            Case 4 : sb.Append(d.ToString("dddd", inv))
                            Case 5 : sb.Append(d.ToString(CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern))
                            Case Else : sb.Append(d.ToString(CultureInfo.CurrentCulture.DateTimeFormat.LongDatePattern))
                        End Select
                    Case "m"c
                        Dim nextIsSecond = False
                        Dim j = i + run
                        While j < fmt.Length AndAlso DateLetters.IndexOf(fmt(j)) < 0
                            j += 1
                        End While
                        If j < fmt.Length AndAlso Char.ToLowerInvariant(fmt(j)) = "s"c Then nextIsSecond = True
                        If run <= 2 AndAlso (lastWasHour OrElse nextIsSecond) Then
                            sb.Append(If(run = 1, d.Minute.ToString(inv), d.ToString("mm", inv)))
                        Else
                            Select Case run
                                Case 1 : sb.Append(d.Month)
                                Case 2 : sb.Append(d.ToString("MM", inv))
                                Case 3 : sb.Append(d.ToString("MMM", inv))
                                Case Else : sb.Append(d.ToString("MMMM", inv))
                            End Select
                        End If
                    Case "n"c : sb.Append(If(run = 1, d.Minute.ToString(inv), d.ToString("mm", inv)))
                    Case "y"c
                        Select Case run
                            Case 1 : sb.Append(d.DayOfYear)
                            Case 2 : sb.Append(d.ToString("yy", inv))
                            Case Else : sb.Append(d.ToString("yyyy", inv))
                        End Select
                    Case "h"c
                        Dim h = If(ampm, hour12, d.Hour)
                        sb.Append(If(run = 1, h.ToString(inv), h.ToString("00", inv)))
                    Case "s"c : sb.Append(If(run = 1, d.Second.ToString(inv), d.ToString("ss", inv)))
                    Case "q"c : sb.Append((d.Month - 1) \ 3 + 1)
                    Case "w"c : sb.Append(If(run = 1, DateAndTime.Weekday(d), DateAndTime.DatePart(DateInterval.WeekOfYear, d)))
                End Select
                lastWasHour = (lc = "h"c)
                i += run
            End While
            Return sb.ToString()
        End Function

    End Class

    <SqliteFunction(Name:="acc", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Friend NotInheritable Class AccScalar
        Inherits SqliteFunction
        Public Overrides Function Invoke(args As Object()) As Object
            Dim rest(args.Length - 2) As Object
            Array.Copy(args, 1, rest, 0, rest.Length)
            Try
                Return AccessFunctions.Eval(CStr(args(0)), rest)
            Catch ex As InvalidCastException
                Throw New OleDbException(ex.Message, ex)
            Catch ex As Exception When Not TypeOf ex Is OleDbException
                Throw New OleDbException("Invalid procedure call or argument.", ex)
            End Try
        End Function
    End Class

    ''' <summary>First, Last, StDev, StDevP, Var, VarP.</summary>
    <SqliteFunction(Name:="accagg", Arguments:=2, FuncType:=FunctionType.Aggregate)>
    Friend NotInheritable Class AccAggregate
        Inherits SqliteFunction

        Private NotInheritable Class State
            Public Name As String
            Public First As Object
            Public Last As Object
            Public Values As New List(Of Double)
        End Class

        Public Overrides Sub [Step](args As Object(), stepNumber As Integer, ByRef contextData As Object)
            Dim st = TryCast(contextData, State)
            If st Is Nothing Then
                st = New State With {.Name = CStr(args(0)), .First = args(1)}
                contextData = st
            End If
            st.Last = args(1)
            Dim v = AccessFunctions.ToNum(args(1))
            If v.HasValue Then st.Values.Add(v.Value)
        End Sub

        Public Overrides Function Final(contextData As Object) As Object
            Dim st = TryCast(contextData, State)
            If st Is Nothing Then Return DBNull.Value
            Select Case st.Name
                Case "first" : Return st.First
                Case "last" : Return st.Last
            End Select
            Dim population = st.Name.EndsWith("p")
            Dim cnt = st.Values.Count
            If cnt < If(population, 1, 2) Then Return DBNull.Value
            Dim mean = 0.0
            For Each x In st.Values
                mean += x
            Next
            mean /= cnt
            Dim ss = 0.0
            For Each x In st.Values
                ss += (x - mean) * (x - mean)
            Next
            Dim var = ss / If(population, cnt, cnt - 1)
            Return If(st.Name.StartsWith("stdev"), Math.Sqrt(var), var)
        End Function
    End Class

End Namespace
