' Reads the opening quantity, rate and value of one stock item from the local Tally ODBC source
' into the form's OB_Qty, OB_Rate and OB_Value fields, or blanks all three if any step throws.
Imports System.Data.Odbc
Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    Private Sub GettingOpbalance()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            Dim conn As New OdbcConnection
            Dim dt As New DataTable
            Try
                ' A 32-bit process has IntPtr.Size 4 and a 64-bit one has 8, so each picks the DSN
                ' matching its bitness.
                If IntPtr.Size = 4 Then
                    conn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    conn = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Dim mystr As String = ""
            If TabControl1.SelectedTab.Name = "Inventory" Then
                ' Doubling single quotes keeps a name such as Men's Wear inside the SQL literal.
                mystr = "Select $Name,$OpeningBalance,$OpeningRate,$OpeningValue From StockItem Where $Name = '" + Replace(Selected_StockItem, "'", "''") + "'"
            ElseIf TabControl1.SelectedTab.Name = "Extract_Monthly" Then
                mystr = "Select $Name,$OpeningBalance,$OpeningRate,$OpeningValue From StockItem Where $Name = '" + Replace(Selected_Item, "'", "''") + "'"
            End If
            conn.Open()
            Try
                Dim da As New OdbcDataAdapter(mystr, conn)
                da.Fill(dt)
            Finally
                ' Finally closes the connection even when Fill throws.
                conn.Close()
                conn.Dispose()
            End Try
            Dim drr As DataRow
            ' With several matching rows the last wins; with none, the fields keep their earlier
            ' values.
            For Each drr In dt.Rows
                ' Indexes 1 to 3 follow the Select order after $Name; a DBNull makes CStr throw,
                ' landing in the catch.
                OB_Qty = CStr(drr(1))
                OB_Rate = CStr(drr(2))
                OB_Value = CStr(drr(3))
            Next
        Catch ex As Exception
            OB_Qty = ""
            OB_Rate = ""
            OB_Value = ""
        End Try
    End Sub
End Class
