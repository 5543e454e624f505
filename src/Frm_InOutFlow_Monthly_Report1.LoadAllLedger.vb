' Lists the voucher types that have at least one voucher, pulled from an ODBC data source through
' ADODB. The rows land on a temporary worksheet through an Excel QueryTable, and column A's names
' then reach Chk_Ext_VchType by way of the clipboard. The sheet is deleted afterwards.
' ScreenUpdating and DisplayAlerts are switched off at the start and switched back on before each
' return.
Imports excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_InOutFlow_Monthly_Report1
    Inherits System.Windows.Forms.Form

    Private Sub LoadAllLedger()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim con As Object = Nothing
        Try
            Dim src As String = Nothing
            Dim where As String = Nothing
            Dim group As String = Nothing

            ' The pieces join into "Select $Name as [Name],$_TotalVouchers as [Total Vouchers]
            ' from  VoucherType where $_TotalVouchers > 0 ".
            src = "$Name as [Name],$_TotalVouchers as [Total Vouchers]"
            where = "$_TotalVouchers > 0"
            group = "VoucherType"
            Dim qtb As Microsoft.Office.Interop.Excel.QueryTable
            Dim rst As Object = Nothing
            Dim ERLM As Integer
            Try
                ' The process bitness picks the DSN: a 4-byte pointer means a 32-bit process and
                ' an 8-byte pointer means a 64-bit one.
                If IntPtr.Size = 4 Then
                    con = CreateObject("ADODB.Connection")
                    con.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    con = CreateObject("ADODB.Connection")
                    con.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' If the connection fails, the progress bar ends, the message is shown, both Excel
                ' settings are restored and the method returns.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
            ERLM = 1
            Try
                rst = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, so the recordset is held on the client; in Open, 1 is
                ' adOpenKeyset and 3 is adLockOptimistic.
                rst.CursorLocation = 3
                rst.Open("Select " & src & " from  " & group & " " & "where" & " " & where & " ", con, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' If the query fails, the open connection is closed before the same exit steps
                ' run.
                con.Close()
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            ' Sheets.Add makes the new sheet the active one, so each ActiveSheet reference below
            ' means this sheet; TempSheet is kept so it can be deleted later.
            Dim TempSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try

                ' Renaming fails if the workbook already has a sheet with this name; the error is
                ' ignored and the sheet keeps its default name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "VoucherType"
            Catch ex As Exception
            End Try
            qtb = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rst, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            GlobalVariable1.cDs = New DataSet
            ' Refresh writes the field headers in row 1 and the data rows from A2 down.
            qtb.Refresh()
            ' The data is already on the sheet at this point, so the connection is no longer
            ' needed.
            con.Close()
            con = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(excel.XlDirection.xlToRight)).Select()
                ' Removes "$" from the header cells, from A1 to the last filled cell on its right.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=excel.XlLookAt.xlPart, SearchOrder:=excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                src = "$Name as [Name],$_TotalVouchers as [Total Vouchers]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Total Vouchers"
                ' Only column A is copied, from A2 down to the last filled cell, so each clipboard
                ' line is one voucher type name without its count.
                ' With A3 empty, A2 alone is taken.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' Without this check, End(xlDown) from A2 with A3 blank would run on to the next
                ' filled cell, or to the sheet's last row.
                If CStr(Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Value) <> "" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(excel.XlDirection.xlDown)).Select()
                End If
                Globals.ThisAddIn.Application.Selection.Copy()
                Dim str As String = Clipboard.GetText
                Try
                    ' Trim drops the trailing line break from the copied text, so
                    ' "Sales\r\nPurchase\r\n" splits into exactly two names and no empty entry.
                    str = str.Replace(ControlChars.Quote, "").Trim
                Catch x As Exception
                End Try
                Dim row() As String = str.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                ' Names are added to whatever the list already holds.
                If Rb_Ext_Select.Checked AndAlso str <> "" Then
                    For Each S As String In row
                        Chk_Ext_VchType.Items.Add(S)
                    Next
                End If
                TempSheet.Select()
                ' Deleting through the selection raises no confirmation prompt, because
                ' DisplayAlerts is off.
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' If any step after the refresh fails, the temporary sheet is still deleted and
                ' the error text is shown.
                GlobalVariable1.EndProgressBar()
                Try
                    TempSheet.Delete()
                Catch
                End Try
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            ' A State of 0 is adStateClosed, so Close is called only on a connection that is still
            ' open.
            If con IsNot Nothing AndAlso con.State <> 0 Then con.Close()
            GlobalVariable1.EndProgressBar()
        End Try

        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

End Class
