' Fills two combo boxes with the names of Tally voucher types that have at least one voucher, by
' passing an ODBC query through a throwaway Excel worksheet. Each method opens an ADO connection
' to the Tally ODBC DSN and runs the query into a recordset. An Excel QueryTable then writes the
' rows onto a new sheet, the name column is copied to the clipboard and split into combo items,
' and the sheet is deleted. Both methods switch off the Excel application's ScreenUpdating and
' DisplayAlerts flags and start the form's progress bar, then restore them at the end. The two
' methods differ only in the combo box they fill.
Imports System.Data
Imports System.Drawing
Imports System.Management
Imports System.Runtime.CompilerServices
Imports iTextSharp
Imports Newtonsoft.Json
Imports WINCER_GRD.CustomDataGridView
Imports WINCER_PF
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_DayBookFilter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds one item per matching voucher type name to CboValue7, appending after any existing
    ''' items.
    ''' </summary>
    Private Sub LoadVoucherType6()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Alerts stay off through the whole run so that deleting the temporary sheet later does
        ' not raise Excel's delete confirmation.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim TallyConObject As Object = Nothing, recSetObject As Object = Nothing
        Try
            Dim strfieldname As String = Nothing, strcriteria As String = Nothing, strtablename As String = Nothing
            ' Tally column names carry a leading $; the aliases give the result columns readable
            ' names.
            strfieldname = "$Name as [Name],$_TotalVouchers as [Total Vouchers]"
            strcriteria = "$_TotalVouchers > 0"
            strtablename = "VoucherType"
            STartProgressBar()
            Dim xlQtable As Microsoft.Office.Interop.Excel.QueryTable
            Try
                ' The DSN has to match the process bitness: a 4-byte pointer means a 32-bit
                ' process and the 32-bit DSN, an 8-byte pointer the 64-bit one.
                If IntPtr.Size = 4 Then
                    TallyConObject = CreateObject("ADODB.Connection")
                    TallyConObject.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    TallyConObject = CreateObject("ADODB.Connection")
                    TallyConObject.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                ' A failed Open is reported as Tally not running, and the method returns before
                ' any sheet is created.
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.",
                                           "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Dim isCacheEnable As Integer = 1
            Try
                recSetObject = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is ADO's client-side cursor, and the Open arguments 1 and 3 are
                ' keyset cursor and optimistic locking, so the whole result is fetched into the
                ' recordset before Excel reads it.
                recSetObject.CursorLocation = 3
                recSetObject.Open("Select " & strfieldname & " from  " & strtablename & " where " & strcriteria & " ", TallyConObject, 1, 3)
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.",
                                           "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Dim TempSheet As Object = Nothing
            Try
                ' Sheets.Add makes the new sheet active, which is why the following lines can
                ' address it through ActiveSheet.
                TempSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    ' Renaming fails if a sheet named VoucherType already exists; the error is
                    ' swallowed and the sheet keeps Excel's default name.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "VoucherType"
                Catch ex As Exception
                End Try
                ' The recordset itself is the QueryTable's source, so Refresh copies its rows onto
                ' the sheet starting at A1, with a header row.
                Dim opConQTable As Object = Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=recSetObject, Destination:=Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                xlQtable = opConQTable
                cDs = New DataSet
                xlQtable.Refresh()
                ' The connection can be closed here because the data now lives on the sheet.
                TallyConObject.Close()
                TallyConObject = Nothing
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()

                ' The header cells run from A1 to the last filled cell on the right, and any $
                ' left from the Tally field names is stripped from them.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                strfieldname = "$Name as [Name],$_TotalVouchers as [Total Vouchers]"
                ' The headers are then set explicitly to the two alias names.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Total Vouchers"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' The selection spans A2 down to the last contiguous filled cell of the name
                ' column, so only names, and not the header or the counts, reach the clipboard.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                ' For example, rows Sales and Payment give the text Sales, newline, Payment,
                ' newline; Trim removes the trailing newline, and the split yields exactly two
                ' items with no empty last entry.
                Dim str As String = Clipboard.GetText()
                Try
                    ' Excel wraps cells that hold special characters in double quotes when
                    ' copying, and these quotes are removed before splitting.
                    str = str.Replace(Chr(34), "").Trim()
                Catch ex As Exception

                End Try
                Dim lst As String() = str.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                For Each line As String In lst
                    CboValue7.Items.Add(line)
                Next
                ' The temporary sheet is selected first because SelectedSheets.Delete removes
                ' whatever is currently selected.
                TempSheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                EndProgressBar()
                ' On failure after the sheet was added, it is removed directly so no partial
                ' VoucherType sheet is left in the workbook.
                If TempSheet IsNot Nothing Then TempSheet.Delete()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            EndProgressBar()
        Catch ex As Exception
            ' Errors outside the inner blocks only stop the progress bar and show no message.
            EndProgressBar()
        Finally
            ' A failed query or refresh must not leave the connection open.
            If TallyConObject IsNot Nothing AndAlso TallyConObject.State <> 0 Then TallyConObject.Close()
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Same flow as LoadVoucherType6, but it fills CboValue8, so a change to the query or the
    ''' clipboard parsing has to be made in both methods.
    ''' </summary>
    Private Sub LoadVoucherType7()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim TallyConObject As Object = Nothing, recSetObject As Object = Nothing
        Try
            Dim strfieldname As String = Nothing, strcriteria As String = Nothing, strtablename As String = Nothing
            strfieldname = "$Name as [Name],$_TotalVouchers as [Total Vouchers]"
            strcriteria = "$_TotalVouchers > 0"
            strtablename = "VoucherType"
            STartProgressBar()
            Dim xlQtable As Microsoft.Office.Interop.Excel.QueryTable
            Try
                If IntPtr.Size = 4 Then
                    TallyConObject = CreateObject("ADODB.Connection")
                    TallyConObject.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    TallyConObject = CreateObject("ADODB.Connection")
                    ' Picks the 64-bit DSN under an 8-byte pointer size, matching the check in
                    ' LoadVoucherType6.
                    TallyConObject.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.",
                                           "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Dim isCacheEnable As Integer = 1
            Try
                recSetObject = CreateObject("ADODB.Recordset")
                recSetObject.CursorLocation = 3
                ' Same client-side keyset query over VoucherType, limited to types whose voucher
                ' total is above zero.
                recSetObject.Open("Select " & strfieldname & " from  " & strtablename & " where " & strcriteria & " ", TallyConObject, 1, 3)
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.",
                                           "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Dim TempSheet As Object = Nothing
            Try
                TempSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "VoucherType"
                Catch ex As Exception

                End Try
                ' The rows land on the newly added active sheet at A1, just as in
                ' LoadVoucherType6.
                Dim opConQTable As Object = Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=recSetObject, Destination:=Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                xlQtable = opConQTable
                cDs = New DataSet
                xlQtable.Refresh()
                TallyConObject.Close()
                TallyConObject = Nothing
                ' Alerts are switched off again just before the sheet is deleted, so the deletion
                ' runs without a prompt.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                strfieldname = "$Name as [Name],$_TotalVouchers as [Total Vouchers]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Total Vouchers"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' Only the name column below the header is copied, so each line of clipboard text
                ' becomes one combo item.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Dim str As String = Clipboard.GetText()
                Try
                    str = str.Replace(Chr(34), "").Trim()
                Catch ex As Exception

                End Try
                Dim lst As String() = str.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                For Each line As String In lst
                    ' Items are appended to CboValue8 and are not cleared first, so calling this
                    ' twice adds each name twice.
                    CboValue8.Items.Add(line)
                Next
                TempSheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                EndProgressBar()
                ' The temporary sheet is deleted on error before the message is shown, so the
                ' workbook returns to its prior set of sheets.
                If TempSheet IsNot Nothing Then TempSheet.Delete()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        Finally
            ' A failed query or refresh must not leave the connection open.
            If TallyConObject IsNot Nothing AndAlso TallyConObject.State <> 0 Then TallyConObject.Close()
        End Try
        ' The Excel flags are restored on the normal path, whether or not the inner block caught
        ' an error.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

End Class
