' Loads the voucher types that have at least one voucher from Tally over ODBC and, when the
' extract-select option is checked, appends their names to the voucher-type checklist. It opens an
' ADO connection through a DSN matching the process bitness and runs a query. The recordset is
' poured into a throwaway worksheet through an Excel QueryTable. The names in column A are copied
' and read back from the clipboard. The temporary sheet is then deleted, and Excel screen updating
' and alerts are restored on every exit path.
Partial Public Class Frm_IncomeExpenditure_Monthly
    Inherits System.Windows.Forms.Form

    Private Sub LoadAllLedger()

        ' Screen updating and alerts stay off for the whole import; each early Exit Sub below, and
        ' the end of the method, set both back to True.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim Conn As Object = Nothing
        Try
            Dim fieldT As String = Nothing
            Dim whereCondN As String = Nothing
            Dim ObjSheet As String = Nothing
            '##### Setup tally fields to fetch tally data ##########
            fieldT = "$Name as [Name],$_TotalVouchers as [Total Vouchers]"
            ' Leaves out voucher types with no vouchers, so only types in use reach the list.
            whereCondN = "$_TotalVouchers > 0"
            ObjSheet = "VoucherType"
            '########################################################
            Dim DT As Microsoft.Office.Interop.Excel.QueryTable
            Dim Rs As Object = Nothing
            Conn = Nothing
            Dim i As Integer
            '######## Craete Connection of tally with odbc #########
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and each picks the
                ' DSN registered for that driver bitness.
                If IntPtr.Size = 4 Then
                    Conn = CreateObject("ADODB.Connection")
                    Conn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    Conn = CreateObject("ADODB.Connection")
                    Conn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception

                ' Any failure to open the DSN is reported as Tally not being open, and the method
                ' leaves before touching the workbook.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

            '######################################################
            i = 1
            '############ Execute the connection ##################
            Try
                Rs = CreateObject("ADODB.Recordset")
                ' 3 is ADO's client-side cursor location; in Open, 1 and 3 request a keyset cursor
                ' and optimistic locking.
                Rs.CursorLocation = 3
                Rs.Open("Select " & fieldT & " from  " & ObjSheet & " where " & whereCondN & " ", Conn, 1, 3)
                Try
                    ' Errors from HttpReplace are swallowed so they cannot abort the load.
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                If Conn IsNot Nothing Then Conn.Close()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            '######################################################
            '######## Copy data from tally to excel #### **********
            Dim TempSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming can fail, for example when a sheet with that name already exists, and
                ' the load then goes on under the default name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "VoucherType"
            Catch ex As Exception

            End Try

            ' The active sheet is the one just added, so the recordset is written there from A1,
            ' with field names in row 1.
            DT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            GlobalVariable1.cDs = New DataSet
            Try
                ' On failure the temporary sheet is removed and the error is rethrown to the outer
                ' handler, which ends the progress bar and closes the connection.
                DT.Refresh()
            Catch
                TempSheet.Delete()
                Throw
            End Try
            ' The connection is only needed until the data is on the sheet.
            Conn.Close()
            Conn = Nothing
            '********************************************
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                ' Strips any "$" from the header cells, from A1 to the last filled cell of that
                ' contiguous row.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                fieldT = "$Name as [Name],$_TotalVouchers as [Total Vouchers]"
                ' The headers are then overwritten with fixed captions, whatever the query
                ' returned.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Total Vouchers"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' Selects from A2 down to the last filled cell in column A, so the copied
                ' text holds only names.
                Dim LastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.Cells(Globals.ThisAddIn.Application.ActiveSheet.Rows.Count, 1).End(Microsoft.Office.Interop.Excel.XlDirection.xlUp).Row
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.ActiveSheet.Cells(LastRow, 1)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Dim cRangeClp As String = Windows.Forms.Clipboard.GetText
                Try
                    ' Trim also drops the line break Excel puts after the last copied cell, so the
                    ' split gives no empty final entry: "Sales\r\nPayment\r\n" becomes the two
                    ' items Sales and Payment.
                    cRangeClp = cRangeClp.Replace(Chr(34), "").Trim
                Catch ex As Exception

                End Try
                Dim Rlen = cRangeClp.Split({Environment.NewLine}, StringSplitOptions.None)
                ' A LastRow of 1 means only the header row exists, so nothing is added; items are
                ' appended without clearing the list first.
                If Rb_Ext_Select.Checked AndAlso LastRow >= 2 Then
                    For Each clr In Rlen
                        Chk_Ext_VchType.Items.Add(clr)
                    Next
                End If
                TempSheet.Select()
                ' Because DisplayAlerts is off, deleting the temporary sheet raises no
                ' confirmation prompt.
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                '################################################
            Catch exp As Exception
                GlobalVariable1.EndProgressBar()
                Try
                    ' The deletion has its own Try so that a failure here does not stop the
                    ' message below from showing.
                    TempSheet.Delete()
                Catch ex As Exception

                End Try
                MessageBox.Show("Voucher types could not be loaded. " & exp.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True

            End Try
            GlobalVariable1.EndProgressBar()
            '#############################################
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
            ' State 0 is ADO's closed state, so only an open connection is closed; this handler
            ' also receives the error rethrown after a failed refresh.
            If Conn IsNot Nothing AndAlso Conn.State <> 0 Then Conn.Close()

        End Try
        ' Reached after success and after handled errors, so Excel is left with updating and
        ' alerts turned back on.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
