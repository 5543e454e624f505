Imports Microsoft.Win32
Imports System.Data.Odbc

Partial Public Class Frm_ImportIntegratedVouchers
    Inherits Form

    Protected Function GetparentOfVchType(ByVal VchType As String) As String

        Dim ParentNM As String = ""

        Try


            Dim constr As String
            Dim con As System.Data.Odbc.OdbcConnection = Nothing
            ' The DSN must match the process bitness, because 32-bit and 64-bit processes each see
            ' only their own ODBC data sources.
            If IntPtr.Size = 4 Then
                constr = "DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}"
                con = New System.Data.Odbc.OdbcConnection(constr)
            ElseIf IntPtr.Size = 8 Then
                constr = "DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}"
                con = New System.Data.Odbc.OdbcConnection(constr)

            End If
            ' Doubling quotes keeps apostrophes in the name inside the literal, and Nothing
            ' becomes an empty name.
            Dim cmd2 As String = "Select $Parent from VoucherType where $Name = '" & If(VchType, "").Replace("'", "''") & "'"
            Dim cmd3 As OdbcCommand = New OdbcCommand(cmd2)

            con.Open()

            cmd3.Connection = con
            Dim dr As OdbcDataReader = cmd3.ExecuteReader
            ' If several rows match, the last one's parent is returned. If none match, the result
            ' stays empty.
            While dr.Read
                ParentNM = dr.Item(0).ToString
            End While
            con.Close()

        Catch ex As Exception


        End Try

        Return ParentNM

    End Function

End Class
