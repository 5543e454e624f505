' Fills combo boxes on the form with the names of voucher types that have at least one voucher,
' read through an ODBC data source. Each method opens an ADO connection, runs a filtered select,
' places the recordset on a temporary worksheet through an Excel query table, copies the name
' column to the clipboard, splits that text into combo items, and then deletes the sheet. Both
' methods run the same steps and differ only in the combo they fill. Screen updating and alerts
' are switched off for the run, and the shared progress bar is started and ended around it.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows

Partial Public Class Frm_DayBookFilter
    Inherits System.Windows.Forms.Form

#Region "Load VoucherType"
    ''' <summary>
    ''' Loads voucher-type names into CboValue5. Items are appended without clearing, so calling it
    ''' twice lists each name twice.
    ''' </summary>
    Private Sub LoadVoucherType4()

        ' These are turned off so the temporary sheet is not drawn while it is built and removed,
        ' and so its deletion raises no confirmation prompt. Both are turned back on at the end of
        ' the method.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim oConnection As Object = Nothing
        Try

            Dim FlStrFields As String = Nothing
            Dim FlStrGrouping As String = Nothing
            Dim FlStrTableName As String = Nothing

            FlStrFields = "$Name as [Name],$_TotalVouchers as [Total Vouchers]"
            ' Keeps only voucher types with a positive voucher count, so types with no entries
            ' never reach the combo.
            FlStrGrouping = "$_TotalVouchers > 0"
            FlStrTableName = "VoucherType"

            GlobalVariable1.STartProgressBar()

            Dim qT As Microsoft.Office.Interop.Excel.QueryTable
            Dim oRecordSet As Object = Nothing

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the process
                ' bitness chooses the matching DSN.
                If IntPtr.Size = 4 Then
                    oConnection = CreateObject("ADODB.Connection")
                    oConnection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    oConnection = CreateObject("ADODB.Connection")
                    oConnection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Any failure to connect is reported as the data source not being open, and the
                ' method returns early.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End Try
            Try
                oRecordSet = CreateObject("ADODB.Recordset")
                oRecordSet.CursorLocation = 3  'adUseClient
                ' The query text becomes "Select <fields> from  VoucherType where $_TotalVouchers
                ' > 0". Cursor type 1 and lock type 3 are the ADO keyset and optimistic values.
                oRecordSet.Open("Select " & FlStrFields & " from  " & FlStrTableName & " where " + FlStrGrouping + " ", oConnection, 1, 3)

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End Try

            Dim TempSheet As Object = Nothing
            Try
                ' Sheets.Add activates the new sheet, so the ActiveSheet references below address
                ' it. TempSheet keeps a handle to it for deletion.
                TempSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    ' If a sheet with this name already exists, the rename fails and is ignored,
                    ' and the temporary sheet keeps Excel's default name.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "VoucherType"
                Catch ex As Exception
                End Try


                ' The recordset becomes the query table's source, with its header row at A1 and
                ' data from A2 down. Refresh pulls the rows onto the sheet.
                qT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=oRecordSet, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                GlobalVariable1.cDs = New DataSet
                qT.Refresh()
                ' Closed and set to Nothing here so the Finally check finds nothing left to close.
                oConnection.Close()
                oConnection = Nothing

                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select()


                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                ' Strips any "$" left from the field names in the header row before the fixed
                ' captions overwrite it.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                FlStrFields = "$Name as [Name],$_TotalVouchers as [Total Vouchers]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Total Vouchers"

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' Selects from A2 down to the last filled cell of the name column, so only names
                ' are copied, without the header or the counts.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                ' The copied rows come back separated by line breaks. Trim drops the trailing
                ' break, so "Sales" CRLF "Purchase" CRLF yields two items with no empty last one.
                ' If the trimmed text is empty, Split still returns one empty string, which is
                ' added as a blank item.
                Dim FlStrDataCopiedFromClipboard As String = Clipboard.GetText()
                Try
                    FlStrDataCopiedFromClipboard = FlStrDataCopiedFromClipboard.Replace("""", "").Trim
                Catch ex As Exception
                End Try

                Dim FlStrsplitterarr() As String = FlStrDataCopiedFromClipboard.Split({Environment.NewLine},
                                                         StringSplitOptions.None)
                For Each member As String In FlStrsplitterarr
                    CboValue5.Items.Add(member)
                Next

                ' Selecting the sheet first makes it the only selected sheet, so
                ' SelectedSheets.Delete removes just the temporary sheet.
                TempSheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception

                ' On a failure after the sheet was added, the temporary sheet is removed and the
                ' exception's own message is shown instead of the connection message.
                GlobalVariable1.EndProgressBar()
                If TempSheet IsNot Nothing Then TempSheet.Delete()

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

            GlobalVariable1.EndProgressBar()

        Catch ex As Exception
            ' Failures outside the inner handlers are swallowed once the progress bar is stopped.
            GlobalVariable1.EndProgressBar()
        Finally
            ' A failed query or refresh must not leave the connection open.
            If oConnection IsNot Nothing AndAlso oConnection.State <> 0 Then oConnection.Close()
        End Try

        ' Restores Excel's display state on both the normal path and the swallowed-error path.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub
    ''' <summary>
    ''' Runs the same steps as LoadVoucherType4, but the names go to CboValue6.
    ''' </summary>
    Private Sub LoadVoucherType5()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim oConnection As Object = Nothing
        Try

            Dim FlStrFields As String = Nothing
            Dim FlStrGrouping As String = Nothing
            Dim FlStrTableName As String = Nothing

            FlStrFields = "$Name as [Name],$_TotalVouchers as [Total Vouchers]"
            FlStrGrouping = "$_TotalVouchers > 0"
            FlStrTableName = "VoucherType"

            GlobalVariable1.STartProgressBar()

            Dim qT As Microsoft.Office.Interop.Excel.QueryTable
            Dim oRecordSet As Object = Nothing
            Try
                ' Process bitness picks the DSN, as in LoadVoucherType4.
                If IntPtr.Size = 4 Then
                    oConnection = CreateObject("ADODB.Connection")
                    oConnection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    oConnection = CreateObject("ADODB.Connection")
                    oConnection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End Try
            Try
                oRecordSet = CreateObject("ADODB.Recordset")
                oRecordSet.CursorLocation = 3  'adUseClient
                ' This is the same filtered query and the same ADO cursor and lock values as
                ' LoadVoucherType4.
                oRecordSet.Open("Select " & FlStrFields & " from  " & FlStrTableName & " where " + FlStrGrouping + " ", oConnection, 1, 3)

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Return
            End Try

            Dim TempSheet As Object = Nothing
            Try
                ' The new sheet becomes active, which is what the ActiveSheet-based range and
                ' query-table calls below rely on.
                TempSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "VoucherType"
                Catch ex As Exception
                End Try


                qT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=oRecordSet, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                GlobalVariable1.cDs = New DataSet
                qT.Refresh()
                ' Cleared so the Finally block does not close the connection a second time.
                oConnection.Close()
                oConnection = Nothing

                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select()


                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                FlStrFields = "$Name as [Name],$_TotalVouchers as [Total Vouchers]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Total Vouchers"

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                ' Line breaks split the copied names into items, after quotes and surrounding
                ' whitespace are removed.
                Dim FlStrDataCopiedFromClipboard As String = Clipboard.GetText()
                Try
                    FlStrDataCopiedFromClipboard = FlStrDataCopiedFromClipboard.Replace("""", "").Trim
                Catch ex As Exception
                End Try

                Dim FlStrsplitterarr() As String = FlStrDataCopiedFromClipboard.Split({Environment.NewLine},
                                                         StringSplitOptions.None)
                For Each member As String In FlStrsplitterarr
                    CboValue6.Items.Add(member)
                Next

                ' Deletes only the temporary sheet, and alerts are still off, so no prompt
                ' appears.
                TempSheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                ' The temporary sheet is removed on failure so it is not left behind in the user's
                ' workbook.
                If TempSheet IsNot Nothing Then TempSheet.Delete()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

            GlobalVariable1.EndProgressBar()

        Catch ex As Exception
            GlobalVariable1.EndProgressBar()

        Finally
            ' A failed query or refresh must not leave the connection open.
            If oConnection IsNot Nothing AndAlso oConnection.State <> 0 Then oConnection.Close()
        End Try
        ' Restores screen updating and alerts after either the normal path or a swallowed error.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
#End Region
End Class
