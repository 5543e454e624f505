' Part of the stand-in for the ACE OLE DB provider (see OleDbConnection.vb): carries the Access SQL
' that the add-in sends over to SQLite. Brackets and double-quoted strings, #date# literals, & joins,
' True/False, Mod, TOP n, DELETE *, SELECT ... INTO, [;database=...] references to other files,
' ? and @name parameters (bound by position), Access functions (through the acc/accagg functions of
' AccessFunctions.vb) and the Access DDL types (COUNTER, YESNO, MEMO, TEXT(n) ...).
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Text

Namespace AccessStub

    Friend Enum TokKind
        Space
        Str
        Ident
        Word
        Number
        Param
        DateLit
        Op
    End Enum

    Friend NotInheritable Class Tok
        Public Kind As TokKind
        Public Text As String
        Public Value As String
        Public Sub New(kind As TokKind, text As String, value As String)
            Me.Kind = kind : Me.Text = text : Me.Value = value
        End Sub
        Public Function IsWord(w As String) As Boolean
            Return Kind = TokKind.Word AndAlso String.Equals(Text, w, StringComparison.OrdinalIgnoreCase)
        End Function
        Public Function IsOp(o As String) As Boolean
            Return Kind = TokKind.Op AndAlso Text = o
        End Function
    End Class

    ''' <summary>One statement carried over: the SQLite text, the parameter slots it uses and, for
    ''' SELECT ... INTO, the target table and the bare SELECT.</summary>
    Friend NotInheritable Class Translated
        Public Sql As String
        Public ParamCount As Integer
        Public IntoTarget As String
        Public Verb As String = ""
    End Class

    Friend NotInheritable Class AccessSql

        ' Access functions that SQLite lacks or treats differently; sent to acc('name', ...).
        Private Shared ReadOnly Scalars As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "now", "date", "time", "year", "month", "day", "hour", "minute", "second", "weekday",
            "datepart", "dateadd", "datediff", "dateserial", "datevalue", "timevalue", "cdate", "format",
            "len", "left", "right", "mid", "ucase", "lcase", "instr", "space", "string", "strreverse",
            "asc", "chr", "str", "val", "cstr", "cdbl", "csng", "cint", "clng", "ccur", "cbyte", "cbool",
            "int", "fix", "sgn", "sqr", "round", "nz", "isnull", "isnumeric", "isdate", "switch", "choose",
            "monthname", "weekdayname"}
        Private Shared ReadOnly Aggregates As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "first", "last", "stdev", "stdevp", "var", "varp"}
        Private Shared ReadOnly TextTypes As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "text", "varchar", "char", "memo", "longtext", "string", "nvarchar", "nchar", "character",
            "note", "longchar", "ntext", "alphanumeric"}
        Private Shared ReadOnly BoolTypes As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "yesno", "bit", "logical", "boolean", "logical1"}
        Private Shared ReadOnly CounterTypes As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "counter", "autoincrement", "identity"}

        Private ReadOnly _conn As OleDbConnection
        Private ReadOnly _named As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        Private _params As Integer

        Private Sub New(conn As OleDbConnection)
            _conn = conn
        End Sub

        Public Shared Function Translate(sql As String, conn As OleDbConnection) As Translated
            Return New AccessSql(conn).Run(sql)
        End Function

        Private Function Run(sql As String) As Translated
            Dim toks = Tokenize(sql)
            ' A trailing ";" ends the one statement Access runs.
            Dim last = LastSig(toks, toks.Count)
            If last >= 0 AndAlso toks(last).IsOp(";") Then toks.RemoveAt(last)
            Concatenations(toks)
            Dim res As New Translated()
            Dim first = NextSig(toks, -1)
            If first < 0 Then res.Sql = "" : Return res
            res.Verb = toks(first).Text.ToUpperInvariant()
            Dim second = NextSig(toks, first)
            If res.Verb = "CREATE" AndAlso second >= 0 AndAlso toks(second).IsWord("TABLE") Then
                toks = CreateTable(toks, second)
            ElseIf res.Verb = "ALTER" AndAlso second >= 0 AndAlso toks(second).IsWord("TABLE") Then
                res.Sql = AlterTable(toks, second)
                res.ParamCount = _params
                Return res
            ElseIf (res.Verb = "INSERT" OrElse res.Verb = "UPDATE") AndAlso Not _conn.IsExcel Then
                WrapDates(toks, first, res.Verb = "INSERT")
            ElseIf res.Verb = "SELECT" Then
                Dim into = FindInto(toks, first)
                If into >= 0 Then
                    Dim fromAt = into + 1
                    While fromAt < toks.Count AndAlso Not (toks(fromAt).IsWord("FROM"))
                        fromAt += 1
                    End While
                    res.IntoTarget = Emit(toks.GetRange(into + 1, fromAt - into - 1)).Trim()
                    toks.RemoveRange(into, fromAt - into)
                    toks.Insert(into, New Tok(TokKind.Space, " ", " "))
                End If
            End If
            res.Sql = Emit(toks)
            res.ParamCount = _params
            Return res
        End Function

        ' ---------------------------------------------------------------- tokens

        Friend Shared Function Tokenize(sql As String) As List(Of Tok)
            Dim list As New List(Of Tok)
            Dim i = 0, n = sql.Length
            While i < n
                Dim c = sql(i)
                Dim start = i
                If Char.IsWhiteSpace(c) Then
                    While i < n AndAlso Char.IsWhiteSpace(sql(i))
                        i += 1
                    End While
                    list.Add(New Tok(TokKind.Space, sql.Substring(start, i - start), " "))
                ElseIf c = "'"c OrElse c = """"c Then
                    Dim sb As New StringBuilder()
                    i += 1
                    While i < n
                        If sql(i) = c Then
                            If i + 1 < n AndAlso sql(i + 1) = c Then
                                sb.Append(c) : i += 2
                            Else
                                Exit While
                            End If
                        Else
                            sb.Append(sql(i)) : i += 1
                        End If
                    End While
                    i = Math.Min(i + 1, n)
                    list.Add(New Tok(TokKind.Str, sql.Substring(start, i - start), sb.ToString()))
                ElseIf c = "["c OrElse c = "`"c Then
                    Dim close = If(c = "["c, "]"c, "`"c)
                    Dim e = sql.IndexOf(close, i + 1)
                    If e < 0 Then e = n
                    list.Add(New Tok(TokKind.Ident, sql.Substring(start, Math.Min(e + 1, n) - start), sql.Substring(i + 1, e - i - 1)))
                    i = Math.Min(e + 1, n)
                ElseIf c = "#"c AndAlso sql.IndexOf("#"c, i + 1) > 0 AndAlso AccessFunctions.ToDate(sql.Substring(i + 1, sql.IndexOf("#"c, i + 1) - i - 1), True) IsNot Nothing Then
                    Dim e = sql.IndexOf("#"c, i + 1)
                    Dim d = CType(AccessFunctions.ToDate(sql.Substring(i + 1, e - i - 1), True), DateTime)
                    list.Add(New Tok(TokKind.DateLit, sql.Substring(i, e - i + 1), AccessFunctions.DateText(d)))
                    i = e + 1
                ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < n AndAlso Char.IsDigit(sql(i + 1))) Then
                    While i < n AndAlso (Char.IsDigit(sql(i)) OrElse sql(i) = "."c)
                        i += 1
                    End While
                    If i < n AndAlso (sql(i) = "e"c OrElse sql(i) = "E"c) AndAlso i + 1 < n AndAlso (Char.IsDigit(sql(i + 1)) OrElse sql(i + 1) = "-"c OrElse sql(i + 1) = "+"c) Then
                        i += 2
                        While i < n AndAlso Char.IsDigit(sql(i))
                            i += 1
                        End While
                    End If
                    list.Add(New Tok(TokKind.Number, sql.Substring(start, i - start), sql.Substring(start, i - start)))
                ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "$"c Then
                    While i < n AndAlso (Char.IsLetterOrDigit(sql(i)) OrElse sql(i) = "_"c OrElse sql(i) = "$"c)
                        i += 1
                    End While
                    list.Add(New Tok(TokKind.Word, sql.Substring(start, i - start), sql.Substring(start, i - start)))
                ElseIf c = "?"c Then
                    i += 1
                    list.Add(New Tok(TokKind.Param, "?", ""))
                ElseIf c = "@"c AndAlso i + 1 < n AndAlso (Char.IsLetterOrDigit(sql(i + 1)) OrElse sql(i + 1) = "_"c) Then
                    i += 1
                    While i < n AndAlso (Char.IsLetterOrDigit(sql(i)) OrElse sql(i) = "_"c)
                        i += 1
                    End While
                    list.Add(New Tok(TokKind.Param, sql.Substring(start, i - start), sql.Substring(start, i - start)))
                Else
                    Dim two = If(i + 1 < n, sql.Substring(i, 2), "")
                    If two = "<>" OrElse two = "<=" OrElse two = ">=" OrElse two = "||" OrElse two = "!=" Then
                        i += 2
                    Else
                        i += 1
                    End If
                    list.Add(New Tok(TokKind.Op, sql.Substring(start, i - start), sql.Substring(start, i - start)))
                End If
            End While
            Return list
        End Function

        Private Shared Function NextSig(toks As List(Of Tok), i As Integer) As Integer
            For j = i + 1 To toks.Count - 1
                If toks(j).Kind <> TokKind.Space Then Return j
            Next
            Return -1
        End Function

        Private Shared Function LastSig(toks As List(Of Tok), i As Integer) As Integer
            For j = i - 1 To 0 Step -1
                If toks(j).Kind <> TokKind.Space Then Return j
            Next
            Return -1
        End Function

        ''' <summary>The INTO of a SELECT ... INTO at the statement's own level, or -1.</summary>
        Private Shared Function FindInto(toks As List(Of Tok), first As Integer) As Integer
            Dim depth = 0
            For j = first + 1 To toks.Count - 1
                Dim t = toks(j)
                If t.IsOp("(") Then
                    depth += 1
                ElseIf t.IsOp(")") Then
                    depth -= 1
                ElseIf depth = 0 Then
                    If t.IsWord("FROM") Then Return -1
                    If t.IsWord("INTO") Then Return j
                End If
            Next
            Return -1
        End Function

        Friend Shared Function Quote(name As String) As String
            Return """" & name.Replace("""", """""") & """"
        End Function

        ' ---------------------------------------------------------------- output

        Private Function Emit(toks As List(Of Tok)) As String
            Dim sb As New StringBuilder()
            Dim depth = 0
            Dim limits As New Dictionary(Of Integer, String)
            Dim i = 0
            While i < toks.Count
                Dim t = toks(i)
                Dim prev = LastSig(toks, i)
                Dim nxt = NextSig(toks, i)
                Select Case t.Kind
                    Case TokKind.Space
                        sb.Append(" "c)
                    Case TokKind.Str
                        sb.Append("'"c).Append(t.Value.Replace("'", "''")).Append("'"c)
                    Case TokKind.DateLit
                        sb.Append("'"c).Append(t.Value).Append("'"c)
                    Case TokKind.Number
                        sb.Append(t.Text)
                    Case TokKind.Param
                        Dim slot As Integer
                        If t.Text = "?" Then
                            slot = _params : _params += 1
                        ElseIf Not _named.TryGetValue(t.Text, slot) Then
                            slot = _params : _params += 1
                            _named(t.Text) = slot
                        End If
                        sb.Append("@p").Append(slot)
                    Case TokKind.Ident
                        If (t.Value.StartsWith(";") OrElse t.Value.IndexOf("database=", StringComparison.OrdinalIgnoreCase) >= 0) AndAlso
                           nxt >= 0 AndAlso toks(nxt).IsOp(".") AndAlso NextSig(toks, nxt) >= 0 Then
                            ' [;database=C:\x.mdb].[Table]: a table of another Access file.
                            Dim tbl = toks(NextSig(toks, nxt))
                            sb.Append(_conn.AttachExternal(ConnectPath(t.Value))).Append("."c).Append(Quote(If(tbl.Kind = TokKind.Ident, tbl.Value, tbl.Text)))
                            i = NextSig(toks, nxt) + 1
                            Continue While
                        End If
                        sb.Append(If(_conn.SheetTable(t.Value), Quote(t.Value)))
                    Case TokKind.Word
                        Dim afterDot = prev >= 0 AndAlso toks(prev).IsOp(".")
                        Dim isCall = nxt >= 0 AndAlso toks(nxt).IsOp("(")
                        Dim w = t.Text.ToUpperInvariant()
                        If Not afterDot AndAlso isCall AndAlso (Scalars.Contains(w) OrElse Aggregates.Contains(w)) Then
                            sb.Append(If(Aggregates.Contains(w), "accagg('", "acc('")).Append(w.ToLowerInvariant()).Append("'")
                            Dim argStart = NextSig(toks, nxt)
                            If argStart >= 0 AndAlso Not toks(argStart).IsOp(")") Then sb.Append(", ")
                            depth += 1
                            i = nxt + 1
                            Continue While
                        End If
                        If afterDot Then
                            sb.Append(t.Text)
                        ElseIf w = "NOW" AndAlso Not isCall Then
                            sb.Append("acc('now')")
                        ElseIf w = "TRUE" Then
                            ' True becomes 1 here, while Access stores and compares True as -1. So
                            ' a test such as Flag = -1 finds no rows that were written with True.
                            sb.Append("1")
                        ElseIf w = "FALSE" Then
                            sb.Append("0")
                        ElseIf w = "MOD" Then
                            ' SQLite's % truncates its operands to integers, while Access's Mod
                            ' rounds them first. So 5.5 Mod 2 is 0 in Access but leaves a
                            ' remainder of 1 here.
                            sb.Append("%")
                        ElseIf w = "DISTINCTROW" Then
                            ' Access's DISTINCTROW drops only rows that repeat whole records of
                            ' the underlying tables. DISTINCT drops every row whose selected
                            ' columns repeat, so it can return fewer rows.
                            sb.Append("DISTINCT")
                        ElseIf w = "DELETE" AndAlso nxt >= 0 AndAlso Not toks(nxt).IsWord("FROM") Then
                            ' DELETE * FROM t / DELETE t.* FROM t
                            sb.Append("DELETE")
                            Dim j = nxt
                            While j < toks.Count AndAlso Not toks(j).IsWord("FROM")
                                j += 1
                            End While
                            i = j
                            sb.Append(" "c)
                            Continue While
                        ElseIf w = "SELECT" Then
                            sb.Append(t.Text)
                            ' SELECT [DISTINCT] TOP n [PERCENT] becomes LIMIT n at the end of this SELECT.
                            Dim j = nxt
                            If j >= 0 AndAlso (toks(j).IsWord("DISTINCT") OrElse toks(j).IsWord("ALL") OrElse toks(j).IsWord("DISTINCTROW")) Then
                                sb.Append(" "c).Append(If(toks(j).IsWord("ALL"), "ALL", "DISTINCT"))
                                j = NextSig(toks, j)
                            End If
                            If j >= 0 AndAlso toks(j).IsWord("TOP") AndAlso NextSig(toks, j) >= 0 AndAlso toks(NextSig(toks, j)).Kind = TokKind.Number Then
                                Dim num = NextSig(toks, j)
                                ' LIMIT n stops at exactly n rows. Access's TOP n also returns
                                ' every row tied with the last one on the ORDER BY columns. With
                                ' PERCENT, which is skipped below, n becomes a row count instead
                                ' of a share of the rows.
                                limits(depth) = toks(num).Text
                                j = num
                                If NextSig(toks, j) >= 0 AndAlso toks(NextSig(toks, j)).IsWord("PERCENT") Then j = NextSig(toks, j)
                                i = j + 1
                                Continue While
                            ElseIf j <> nxt Then
                                i = j
                                sb.Append(" "c)
                                Continue While
                            End If
                        ElseIf t.Text.Contains("$") Then
                            sb.Append(If(_conn.SheetTable(t.Text), t.Text))
                        Else
                            sb.Append(t.Text)
                        End If
                    Case Else
                        If t.IsOp("/") Then
                            ' Access divides in floating point.
                            sb.Append("*1.0/")
                        ElseIf t.IsOp("(") Then
                            depth += 1
                            sb.Append("("c)
                        ElseIf t.IsOp(")") Then
                            If limits.ContainsKey(depth) Then sb.Append(" LIMIT ").Append(limits(depth)) : limits.Remove(depth)
                            depth -= 1
                            sb.Append(")"c)
                        Else
                            ' Other operators pass through unchanged. For example, + between two
                            ' texts adds them as numbers in SQLite, where Access joins them.
                            ' Access's \ integer-division operator has no SQLite counterpart.
                            sb.Append(t.Text)
                        End If
                End Select
                i += 1
            End While
            If limits.ContainsKey(0) Then sb.Append(" LIMIT ").Append(limits(0))
            Return sb.ToString()
        End Function

        Private Shared Function ConnectPath(connect As String) As String
            For Each part In connect.Split(";"c)
                Dim eq = part.IndexOf("="c)
                If eq > 0 AndAlso part.Substring(0, eq).Trim().Equals("database", StringComparison.OrdinalIgnoreCase) Then Return part.Substring(eq + 1).Trim()
            Next
            Return ""
        End Function

        ' ---------------------------------------------------------------- & joins

        Private Shared ReadOnly Bounds As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "AND", "OR", "NOT", "LIKE", "BETWEEN", "IN", "IS", "AS", "FROM", "WHERE", "GROUP", "BY", "ORDER", "HAVING",
            "SELECT", "THEN", "ELSE", "WHEN", "END", "ON", "UNION", "VALUES", "SET", "INTO", "JOIN", "ASC", "DESC",
            "DISTINCT", "ALL", "TOP", "PERCENT"}

        Private Shared Function IsBound(toks As List(Of Tok), j As Integer) As Boolean
            Dim t = toks(j)
            If t.Kind = TokKind.Op Then Return t.Text = "," OrElse t.Text = ";" OrElse t.Text = "=" OrElse t.Text = "<>" OrElse t.Text = "<" OrElse t.Text = ">" OrElse t.Text = "<=" OrElse t.Text = ">=" OrElse t.Text = "!="
            If t.Kind = TokKind.Word Then Return Bounds.Contains(t.Text)
            If t.Kind = TokKind.Number Then Return LastSig(toks, j) >= 0 AndAlso toks(LastSig(toks, j)).IsWord("TOP")
            Return False
        End Function

        ''' <summary>a &amp; b &amp; c becomes acc('concat', a, b, c): Access joins below + and -,
        ''' and a Null part counts as empty text.</summary>
        Private Shared Sub Concatenations(toks As List(Of Tok))
            Do
                Dim amp = toks.FindIndex(Function(t) t.IsOp("&"))
                If amp < 0 Then Return
                Dim first = amp - 1, depth = 0
                While first >= 0
                    If toks(first).IsOp(")") Then
                        depth += 1
                    ElseIf toks(first).IsOp("(") Then
                        If depth = 0 Then Exit While
                        depth -= 1
                    ElseIf depth = 0 AndAlso IsBound(toks, first) Then
                        Exit While
                    End If
                    first -= 1
                End While
                first += 1
                Dim cuts As New List(Of Integer) From {first - 1}
                Dim last = amp
                depth = 0
                While last < toks.Count
                    If toks(last).IsOp("(") Then
                        depth += 1
                    ElseIf toks(last).IsOp(")") Then
                        If depth = 0 Then Exit While
                        depth -= 1
                    ElseIf depth = 0 AndAlso toks(last).IsOp("&") Then
                        cuts.Add(last)
                    ElseIf depth = 0 AndAlso IsBound(toks, last) Then
                        Exit While
                    End If
                    last += 1
                End While
                cuts.Add(last)
                Dim joined As New List(Of Tok) From {New Tok(TokKind.Space, " ", " "), New Tok(TokKind.Word, "acc", "acc"), New Tok(TokKind.Op, "(", "("), New Tok(TokKind.Str, "'concat'", "concat")}
                For k = 0 To cuts.Count - 2
                    joined.Add(New Tok(TokKind.Op, ",", ","))
                    joined.AddRange(toks.GetRange(cuts(k) + 1, cuts(k + 1) - cuts(k) - 1))
                Next
                joined.Add(New Tok(TokKind.Op, ")", ")"))
                toks.RemoveRange(first, last - first)
                toks.InsertRange(first, joined)
            Loop
        End Sub

        ' ---------------------------------------------------------------- dates written

        ''' <summary>A value written to a date column goes through CDate, so that text such as
        ''' "03/15/2024 10:20:30" is kept as a date, as Access keeps it.</summary>
        Private Sub WrapDates(toks As List(Of Tok), first As Integer, isInsert As Boolean)
            Dim at = NextSig(toks, first)
            If isInsert Then
                If at < 0 OrElse Not toks(at).IsWord("INTO") Then Return
                at = NextSig(toks, at)
            End If
            If at < 0 Then Return
            Dim tableEnd = at
            If toks(at).Kind = TokKind.Ident AndAlso NextSig(toks, at) >= 0 AndAlso toks(NextSig(toks, at)).IsOp(".") Then tableEnd = NextSig(toks, NextSig(toks, at))
            If tableEnd < 0 Then Return
            Dim columns = _conn.ColumnCodes(Emit(toks.GetRange(at, tableEnd - at + 1)))
            If columns.Count = 0 Then Return
            Dim isDate = Function(name As String) columns.Exists(Function(c) c.Value = 7 AndAlso c.Key.Equals(name, StringComparison.OrdinalIgnoreCase))
            Dim wraps As New List(Of Integer())
            Dim j = NextSig(toks, tableEnd)
            If isInsert Then
                Dim names As New List(Of String)
                If j >= 0 AndAlso toks(j).IsOp("(") Then
                    Dim close = Matching(toks, j)
                    For Each part In SplitTop(toks, j + 1, close)
                        Dim s = Sig(part)
                        If s.Count > 0 Then names.Add(NameOf_(s(s.Count - 1)))
                    Next
                    j = NextSig(toks, close)
                Else
                    names = columns.ConvertAll(Function(c) c.Key)
                End If
                If j < 0 OrElse Not toks(j).IsWord("VALUES") Then Return
                Dim open = NextSig(toks, j)
                If open < 0 OrElse Not toks(open).IsOp("(") Then Return
                Dim k = 0, start = open + 1, depth = 0
                For m = open + 1 To Matching(toks, open)
                    If toks(m).IsOp("(") Then depth += 1
                    If toks(m).IsOp(")") Then depth -= 1
                    If (depth = 0 AndAlso toks(m).IsOp(",")) OrElse depth < 0 Then
                        If k < names.Count AndAlso isDate(names(k)) Then wraps.Add({start, m - 1})
                        k += 1 : start = m + 1
                    End If
                Next
            Else
                If j < 0 OrElse Not toks(j).IsWord("SET") Then Return
                Dim start = j + 1, depth = 0, m = j + 1
                While m <= toks.Count
                    Dim atEnd = m = toks.Count OrElse (depth = 0 AndAlso toks(m).IsWord("WHERE"))
                    If atEnd OrElse (depth = 0 AndAlso toks(m).IsOp(",")) Then
                        Dim eq = start
                        While eq < m AndAlso Not toks(eq).IsOp("=")
                            eq += 1
                        End While
                        Dim target = LastSig(toks, eq)
                        If eq < m AndAlso target >= start AndAlso isDate(NameOf_(toks(target))) Then wraps.Add({eq + 1, m - 1})
                        start = m + 1
                        If atEnd Then Exit While
                    ElseIf toks(m).IsOp("(") Then
                        depth += 1
                    ElseIf toks(m).IsOp(")") Then
                        depth -= 1
                    End If
                    m += 1
                End While
            End If
            For w = wraps.Count - 1 To 0 Step -1
                toks.Insert(wraps(w)(1) + 1, New Tok(TokKind.Op, ")", ")"))
                toks.InsertRange(wraps(w)(0), {New Tok(TokKind.Space, " ", " "), New Tok(TokKind.Word, "acc", "acc"), New Tok(TokKind.Op, "(", "("), New Tok(TokKind.Str, "'cdate'", "cdate"), New Tok(TokKind.Op, ",", ",")})
            Next
        End Sub

        Private Shared Function Matching(toks As List(Of Tok), open As Integer) As Integer
            Dim depth = 0
            For j = open To toks.Count - 1
                If toks(j).IsOp("(") Then depth += 1
                If toks(j).IsOp(")") Then
                    depth -= 1
                    If depth = 0 Then Return j
                End If
            Next
            Return toks.Count - 1
        End Function

        ' ---------------------------------------------------------------- DDL

        ''' <summary>Splits toks(from..to-1) at commas outside parentheses.</summary>
        Private Shared Function SplitTop(toks As List(Of Tok), from As Integer, [to] As Integer) As List(Of List(Of Tok))
            Dim parts As New List(Of List(Of Tok))
            Dim cur As New List(Of Tok)
            Dim depth = 0
            For j = from To [to] - 1
                Dim t = toks(j)
                If t.IsOp("(") Then depth += 1
                If t.IsOp(")") Then depth -= 1
                If depth = 0 AndAlso t.IsOp(",") Then
                    parts.Add(cur) : cur = New List(Of Tok)
                Else
                    cur.Add(t)
                End If
            Next
            parts.Add(cur)
            Return parts
        End Function

        Private Shared Function Sig(part As List(Of Tok)) As List(Of Tok)
            Return part.FindAll(Function(t) t.Kind <> TokKind.Space)
        End Function

        Private Shared Function NameOf_(t As Tok) As String
            Return If(t.Kind = TokKind.Ident OrElse t.Kind = TokKind.Str, t.Value, t.Text)
        End Function

        ''' <summary>Column definition with the Access type carried over; counter columns become the
        ''' rowid when asCounterKey is set.</summary>
        Private Shared Function ColumnDef(part As List(Of Tok), asCounterKey As Boolean, ByRef isCounter As Boolean) As List(Of Tok)
            Dim s = Sig(part)
            isCounter = False
            If s.Count < 2 OrElse s(1).Kind <> TokKind.Word Then Return part
            Dim typ = s(1).Text
            Dim out As New List(Of Tok) From {s(0), New Tok(TokKind.Space, " ", " ")}
            Dim k = 2
            Dim args As New List(Of Tok)
            If k < s.Count AndAlso s(k).IsOp("(") Then
                While k < s.Count
                    args.Add(s(k))
                    k += 1
                    If args(args.Count - 1).IsOp(")") Then Exit While
                End While
            End If
            Dim rest = s.GetRange(k, s.Count - k)
            If CounterTypes.Contains(typ) Then
                isCounter = True
                ' A counter column that cannot become the rowid key is a plain INTEGER and gets no
                ' numbers of its own. In Access, an AutoNumber column always fills itself.
                out.Add(New Tok(TokKind.Word, If(asCounterKey, "INTEGER PRIMARY KEY AUTOINCREMENT", "INTEGER"), ""))
                rest.RemoveAll(Function(t) t.IsWord("PRIMARY") OrElse t.IsWord("KEY"))
            Else
                out.Add(s(1))
                ' A size such as TEXT(50) is kept in the type, but SQLite does not enforce it. So
                ' longer text is stored here where Access rejects it.
                out.AddRange(args)
                ' NOCASE folds only ASCII letters, so accented capitals and small letters still
                ' differ here. Access compares text without regard to case for all letters.
                If TextTypes.Contains(typ) Then out.Add(New Tok(TokKind.Word, " COLLATE NOCASE", ""))
                If BoolTypes.Contains(typ) AndAlso Not rest.Exists(Function(t) t.IsWord("DEFAULT")) Then out.Add(New Tok(TokKind.Word, " DEFAULT 0", ""))
            End If
            For Each t In rest
                out.Add(New Tok(TokKind.Space, " ", " "))
                out.Add(t)
            Next
            Return out
        End Function

        Private Shared Function CreateTable(toks As List(Of Tok), tableAt As Integer) As List(Of Tok)
            Dim open = tableAt
            While open < toks.Count AndAlso Not toks(open).IsOp("(")
                open += 1
            End While
            If open >= toks.Count Then Return toks
            Dim depth = 0, close = -1
            For j = open To toks.Count - 1
                If toks(j).IsOp("(") Then depth += 1
                If toks(j).IsOp(")") Then depth -= 1 : If depth = 0 Then close = j : Exit For
            Next
            If close < 0 Then Return toks
            Dim parts = SplitTop(toks, open + 1, close)
            ' The one-column primary key, to fold into a counter column.
            Dim pkCol As String = Nothing
            Dim counterCols As New List(Of String)
            For Each p In parts
                Dim s = Sig(p)
                If s.Count >= 2 AndAlso s(0).IsWord("PRIMARY") Then
                    Dim cols = s.FindAll(Function(t) t.Kind = TokKind.Ident OrElse t.Kind = TokKind.Word AndAlso Not t.IsWord("PRIMARY") AndAlso Not t.IsWord("KEY"))
                    If cols.Count = 1 Then pkCol = NameOf_(cols(0))
                ElseIf s.Count >= 2 AndAlso s(1).Kind = TokKind.Word AndAlso CounterTypes.Contains(s(1).Text) Then
                    counterCols.Add(NameOf_(s(0)))
                End If
            Next
            Dim hasOtherPk = parts.Exists(Function(p) Sig(p).Count > 0 AndAlso Sig(p)(0).IsWord("PRIMARY")) AndAlso
                             (pkCol Is Nothing OrElse Not counterCols.Exists(Function(c) c.Equals(pkCol, StringComparison.OrdinalIgnoreCase)))
            Dim outParts As New List(Of List(Of Tok))
            Dim keyTaken = False
            For Each p In parts
                Dim s = Sig(p)
                If s.Count = 0 Then Continue For
                If s(0).IsWord("PRIMARY") AndAlso pkCol IsNot Nothing AndAlso counterCols.Exists(Function(c) c.Equals(pkCol, StringComparison.OrdinalIgnoreCase)) Then Continue For
                If s(0).IsWord("PRIMARY") OrElse s(0).IsWord("FOREIGN") OrElse s(0).IsWord("CONSTRAINT") OrElse s(0).IsWord("UNIQUE") OrElse s(0).IsWord("CHECK") Then
                    outParts.Add(p)
                    Continue For
                End If
                Dim isCounter As Boolean
                Dim name = NameOf_(s(0))
                Dim asKey = Not hasOtherPk AndAlso Not keyTaken AndAlso (pkCol Is Nothing OrElse name.Equals(pkCol, StringComparison.OrdinalIgnoreCase))
                outParts.Add(ColumnDef(p, asKey, isCounter))
                If isCounter AndAlso asKey Then keyTaken = True
            Next
            Dim res = toks.GetRange(0, open + 1)
            For k = 0 To outParts.Count - 1
                If k > 0 Then res.Add(New Tok(TokKind.Op, ",", ","))
                res.AddRange(outParts(k))
            Next
            res.AddRange(toks.GetRange(close, toks.Count - close))
            Return res
        End Function

        ''' <summary>ALTER TABLE t ADD [COLUMN] a type, b type: one SQLite ALTER per column.</summary>
        Private Function AlterTable(toks As List(Of Tok), tableAt As Integer) As String
            Dim nameAt = NextSig(toks, tableAt)
            Dim addAt = If(nameAt >= 0, NextSig(toks, nameAt), -1)
            If addAt < 0 OrElse Not toks(addAt).IsWord("ADD") Then Return Emit(toks)
            Dim colAt = NextSig(toks, addAt)
            If colAt >= 0 AndAlso toks(colAt).IsWord("CONSTRAINT") Then Return Emit(toks)
            If colAt >= 0 AndAlso toks(colAt).IsWord("COLUMN") Then colAt = NextSig(toks, colAt)
            If colAt < 0 Then Return Emit(toks)
            Dim head = "ALTER TABLE " & Emit(New List(Of Tok) From {toks(nameAt)}) & " ADD COLUMN "
            Dim stmts As New List(Of String)
            For Each p In SplitTop(toks, colAt, toks.Count)
                If Sig(p).Count = 0 Then Continue For
                Dim isCounter As Boolean
                stmts.Add(head & Emit(ColumnDef(p, False, isCounter)).Trim())
            Next
            Return String.Join("; ", stmts)
        End Function

    End Class

End Namespace
