' Part of the XML/HTTP stand-in for the accounting program (see Server.vb): the ODBC connection to
' the sample company's MariaDB tables (stubs/Accounting/schema.sql); values always go as parameters.
Imports System.Data
Imports System.Data.Odbc

Namespace XmlServer
    Public Class Db
        Implements IDisposable
        Private ReadOnly Cn As OdbcConnection
        Public Tx As OdbcTransaction

        Public Sub New(connStr As String)
            Cn = New OdbcConnection(connStr)
            Cn.Open()
        End Sub

        Private Function Cmd(sql As String, args As Object()) As OdbcCommand
            Dim c As New OdbcCommand(sql, Cn, Tx)
            For Each a In args
                c.Parameters.Add(New OdbcParameter With {.Value = If(a, DBNull.Value)})
            Next
            Return c
        End Function

        Public Function Query(sql As String, ParamArray args As Object()) As DataTable
            Dim t As New DataTable()
            Using c = Cmd(sql, args), a As New OdbcDataAdapter(c)
                a.Fill(t)
            End Using
            Return t
        End Function

        Public Function Exec(sql As String, ParamArray args As Object()) As Integer
            Using c = Cmd(sql, args)
                Return c.ExecuteNonQuery()
            End Using
        End Function

        Public Function Scalar(sql As String, ParamArray args As Object()) As Object
            Using c = Cmd(sql, args)
                Dim o = c.ExecuteScalar()
                If o Is DBNull.Value Then Return Nothing
                Return o
            End Using
        End Function

        Public Sub Begin()
            Tx = Cn.BeginTransaction()
        End Sub

        Public Sub Commit()
            Tx.Commit() : Tx = Nothing
        End Sub

        Public Sub Rollback()
            Tx.Rollback() : Tx = Nothing
        End Sub

        ''' <summary>The named company's (else the open company's) current financial year.</summary>
        Public Function CompanyPeriod(company As String) As Tuple(Of Date, Date)
            Dim t = Query("SELECT `$StartingFrom`, `$BooksFrom` FROM tl_company ORDER BY (`$Name` = ?) DESC, (`$IsCurrent` = 'Yes') DESC LIMIT 1", company)
            Dim f As Date = New Date(Today.Year - If(Today.Month < 4, 1, 0), 4, 1)
            If t.Rows.Count > 0 Then
                If Not IsDBNull(t.Rows(0)(0)) Then
                    f = CDate(t.Rows(0)(0))
                ElseIf Not IsDBNull(t.Rows(0)(1)) Then
                    f = CDate(t.Rows(0)(1))
                End If
            End If
            Return Tuple.Create(f, f.AddYears(1).AddDays(-1))
        End Function

        ''' <summary>Turns to the books of the named company: each loaded company keeps its own database, the one
        ''' whose tl_company marks it as the open one there. The open company's books are the connection's own.</summary>
        Public Sub OpenCompany(company As String)
            If company = "" Then Return
            For Each s As DataRow In Query("SELECT table_schema FROM information_schema.tables WHERE table_name = 'tl_company'").Rows
                If CInt(Scalar("SELECT COUNT(*) FROM `" & Str(s(0)) & "`.tl_company WHERE `$Name` = ? AND `$IsCurrent` = 'Yes'", company)) > 0 Then
                    ' USE rather than ChangeDatabase: Mono's ODBC passes the catalog so that the driver at times fails to allocate it (HY001).
                    Exec("USE `" & Str(s(0)) & "`")
                    Return
                End If
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Cn.Dispose()
        End Sub
    End Class
End Namespace
