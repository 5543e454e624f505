' Stand-in for the accounting program's SQL parser: turns the dialect the add-in writes into MariaDB SQL.
' [Alias] -> `Alias`; a Contains b -> a LIKE '%b%' (substring, case-insensitive); x Not Null -> x <> '';
' AS Two Words -> AS `Two Words`; a comma right before FROM is dropped. Strings are left as they are.
Imports System.Collections.Generic
Imports System.Text

Public Module DialectRewriter

    Private Enum Kind
        Space
        Word
        SingleQuoted
        DoubleQuoted
        Backticked
        Bracketed
        Other
    End Enum

    Private Structure Token
        Public K As Kind
        Public Text As String
    End Structure

    ' Words that end an unbracketed alias. ON is not one: the program's selects join no tables, and
    ' an alias may hold it (AS Name on PAN).
    Private ReadOnly ClauseWords As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "FROM", "WHERE", "ORDER", "GROUP", "HAVING", "LIMIT", "UNION", "AND", "OR", "JOIN", "INTO", "AS"}

    Public Function Rewrite(sql As String) As String
        Dim tokens As List(Of Token) = Tokenize(sql)
        Dim first As Integer = NextSignificant(tokens, 0)
        If first < 0 OrElse tokens(first).K <> Kind.Word OrElse
           Not tokens(first).Text.Equals("SELECT", StringComparison.OrdinalIgnoreCase) Then Return sql
        Dim sb As New StringBuilder(sql.Length + 32)
        Dim previous As Integer = -1
        Dim i As Integer = 0
        While i < tokens.Count
            Dim t As Token = tokens(i)
            Dim nextIndex As Integer = NextSignificant(tokens, i + 1)
            If t.K = Kind.Bracketed Then
                sb.Append("`").Append(t.Text.Substring(1, t.Text.Length - 2).Replace("`", "``")).Append("`")
            ElseIf IsWord(t, "Contains") AndAlso previous >= 0 AndAlso nextIndex >= 0 Then
                sb.Append("LIKE ").Append(LikeOperand(tokens(nextIndex)))
                i = nextIndex
            ElseIf IsWord(t, "Not") AndAlso nextIndex >= 0 AndAlso IsWord(tokens(nextIndex), "Null") AndAlso
                   Not (previous >= 0 AndAlso IsWord(tokens(previous), "Is")) Then
                sb.Append("<> ''")
                i = nextIndex
            ElseIf IsWord(t, "As") AndAlso nextIndex >= 0 AndAlso IsAliasWord(tokens(nextIndex)) Then
                Dim words As New List(Of String)
                Dim j As Integer = nextIndex
                Dim last As Integer = nextIndex
                While j >= 0 AndAlso IsAliasWord(tokens(j))
                    words.Add(tokens(j).Text)
                    last = j
                    j = NextSignificant(tokens, j + 1)
                End While
                If words.Count > 1 Then
                    sb.Append(t.Text).Append(" `").Append(String.Join(" ", words).Replace("`", "``")).Append("`")
                    i = last
                Else
                    sb.Append(t.Text)
                End If
            ElseIf t.K = Kind.Other AndAlso t.Text = "," AndAlso nextIndex >= 0 AndAlso IsWord(tokens(nextIndex), "FROM") Then
                ' the empty tail of a field list
            Else
                sb.Append(t.Text)
            End If
            If tokens(i).K <> Kind.Space Then previous = i
            i += 1
        End While
        Return sb.ToString()
    End Function

    Private Function IsWord(t As Token, word As String) As Boolean
        Return t.K = Kind.Word AndAlso t.Text.Equals(word, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Function IsAliasWord(t As Token) As Boolean
        Return t.K = Kind.Word AndAlso Not ClauseWords.Contains(t.Text)
    End Function

    ' The LIKE pattern for "Contains <operand>": the operand as a substring, its % _ \ taken literally.
    Private Function LikeOperand(t As Token) As String
        Select Case t.K
            Case Kind.SingleQuoted, Kind.DoubleQuoted
                Dim value As String = Unquote(t.Text)
                Dim pattern As String = value.Replace("\", "\\").Replace("%", "\%").Replace("_", "\_")
                Return "'%" & pattern.Replace("\", "\\").Replace("'", "''") & "%'"
            Case Kind.Bracketed
                Return "CONCAT('%', `" & t.Text.Substring(1, t.Text.Length - 2) & "`, '%')"
            Case Else
                Return "CONCAT('%', REPLACE(REPLACE(REPLACE(" & t.Text &
                       ", '\\', '\\\\'), '%', '\\%'), '_', '\\_'), '%')"
        End Select
    End Function

    Private Function Unquote(literal As String) As String
        Dim q As Char = literal(0)
        Dim sb As New StringBuilder()
        Dim i As Integer = 1
        While i < literal.Length - 1
            Dim c As Char = literal(i)
            If c = "\"c AndAlso i + 1 < literal.Length - 1 Then
                i += 1
                c = literal(i)
            ElseIf c = q AndAlso i + 1 < literal.Length - 1 AndAlso literal(i + 1) = q Then
                i += 1
            End If
            sb.Append(c)
            i += 1
        End While
        Return sb.ToString()
    End Function

    Private Function NextSignificant(tokens As List(Of Token), start As Integer) As Integer
        For i As Integer = start To tokens.Count - 1
            If tokens(i).K <> Kind.Space Then Return i
        Next
        Return -1
    End Function

    Private Function Tokenize(sql As String) As List(Of Token)
        Dim tokens As New List(Of Token)
        Dim i As Integer = 0
        While i < sql.Length
            Dim c As Char = sql(i)
            Dim start As Integer = i
            Dim k As Kind
            If Char.IsWhiteSpace(c) Then
                k = Kind.Space
                While i < sql.Length AndAlso Char.IsWhiteSpace(sql(i))
                    i += 1
                End While
            ElseIf c = "/"c AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "*"c Then
                k = Kind.Space
                Dim e As Integer = sql.IndexOf("*/", i + 2, StringComparison.Ordinal)
                i = If(e < 0, sql.Length, e + 2)
            ElseIf c = "'"c OrElse c = """"c OrElse c = "`"c Then
                k = If(c = "'"c, Kind.SingleQuoted, If(c = """"c, Kind.DoubleQuoted, Kind.Backticked))
                i += 1
                While i < sql.Length
                    If sql(i) = "\"c AndAlso c <> "`"c Then
                        i += 2
                    ElseIf sql(i) = c Then
                        If i + 1 < sql.Length AndAlso sql(i + 1) = c Then
                            i += 2
                        Else
                            i += 1
                            Exit While
                        End If
                    Else
                        i += 1
                    End If
                End While
                i = Math.Min(i, sql.Length)
            ElseIf c = "["c AndAlso sql.IndexOf("]"c, i) > i Then
                k = Kind.Bracketed
                i = sql.IndexOf("]"c, i) + 1
            ElseIf Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "$"c OrElse AscW(c) > 127 Then
                k = Kind.Word
                While i < sql.Length AndAlso (Char.IsLetterOrDigit(sql(i)) OrElse sql(i) = "_"c OrElse sql(i) = "$"c OrElse
                                              sql(i) = "."c OrElse AscW(sql(i)) > 127)
                    i += 1
                End While
            Else
                k = Kind.Other
                i += 1
            End If
            tokens.Add(New Token With {.K = k, .Text = sql.Substring(start, i - start)})
        End While
        Return tokens
    End Function

End Module
