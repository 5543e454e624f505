' Looks up the stock item named in Selected_Item through the Tally ODBC driver and stores its
' opening balance, rate and value in OB_Qty, OB_Rate and OB_Value, which become empty strings on
' any failure.
Imports System.Data.Odbc


Partial Public Class Frm_MonthlySummaries
    Inherits System.Windows.Forms.Form

    Private Sub Inv_GettingOpbalance()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try
            Dim conn As New OdbcConnection
            Dim dtb As New DataTable
            Try
                ' Process bitness picks the DSN: a 4-byte pointer uses the 32-bit DSN, an 8-byte
                ' one the 64-bit DSN.
                If IntPtr.Size = 4 Then ' 32-bit system
                    conn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then ' 64-bit system
                    conn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try

            Dim SQLQY As String

            ' Doubling single quotes keeps a name like O'Neil from ending the quoted literal.
            SQLQY = "Select $Name,$OpeningBalance,$OpeningRate,$OpeningValue From StockItem Where $Name = '" & Replace(Selected_Item, "'", "''") & "'"
            conn.Open()
            Try
                Dim dta As New OdbcDataAdapter(SQLQY, conn)
                dta.Fill(dtb)
            Finally
                conn.Close()
                conn.Dispose()
            End Try

            ' With several matching rows the last one wins; with none, the fields keep their
            ' earlier values.
            For Each dr As DataRow In dtb.Rows
                OB_Qty = dr.Item(1)
                OB_Rate = dr.Item(2)
                OB_Value = dr.Item(3)
            Next

        Catch ex As Exception
            OB_Qty = ""
            OB_Rate = ""
            OB_Value = ""
        End Try

    End Sub

End Class
