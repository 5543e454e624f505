' Both methods fill a voucher-type combo box from Tally over ODBC. Each opens an ADODB connection
' whose DSN depends on process bitness and queries voucher types that have vouchers. The recordset
' is written into a temporary Excel sheet through a QueryTable, and the header row is fixed. Names
' from column A are copied to the clipboard, split into lines and added to the combo before the
' sheet is deleted. The two methods differ only in the target box: LoadVoucherType fills CboValue1
' and LoadVoucherType1 fills CboValue2.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window
Imports Microsoft.Office.Interop.Excel
Imports Newtonsoft.Json

Partial Public Class Frm_DayBookFilter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills CboValue1. Excel screen updating and alerts are switched off first so the temporary
    ''' sheet work is invisible and its deletion raises no prompt.
    ''' </summary>
    Private Sub LoadVoucherType()
        With Globals.ThisAddIn.Application
            .ScreenUpdating = False
            .DisplayAlerts = False
        End With
        ' Declared outside the Try so the Finally block can still close a connection left open by
        ' a failure.
        Dim oConnection As Object = Nothing, objMyCommand As Object = Nothing
        Try
            Dim fields As String = Nothing, Filter As String = Nothing, From As String = Nothing
            ' Tally fields are prefixed with "$". The aliases become the query's column headers,
            ' which the sheet later rewrites explicitly.
            fields = "$Name as [Name],$_TotalVouchers as [Total Vouchers]"
            Filter = "$_TotalVouchers > 0"
            From = "VoucherType"

            STartProgressBar()


            Try
                ' A 4-byte pointer means a 32-bit process and selects the 32-bit DSN; 8 bytes
                ' selects the 64-bit DSN. Any other size leaves oConnection Nothing, so the
                ' recordset open below fails and shows the same message.
                If IntPtr.Size = 4 Then
                    oConnection = CreateObject("ADODB.Connection")
                    oConnection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    oConnection = CreateObject("ADODB.Connection")
                    oConnection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Dim nPlatform As Integer = 1
            Try
                objMyCommand = CreateObject("ADODB.Recordset")
                ' A client-side cursor loads all rows locally. The later arguments 1 and 3 are
                ' adOpenKeyset and adLockOptimistic.
                objMyCommand.CursorLocation = 3 'adUseClientBatch
                ' Builds "Select ... from  VoucherType where $_TotalVouchers > 0 ", so only types
                ' with at least one voucher are returned.
                objMyCommand.Open("Select " & fields & " from  " & From & " where " & Filter & " ", oConnection, 1, 3)
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Dim TempSheet As Object = Nothing
            Try
                ' Sheets.Add activates the new sheet, which is why the steps below can address it
                ' as ActiveSheet.
                TempSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    ' Renaming fails if a sheet with this name already exists. The error is
                    ' ignored and the sheet keeps its default name; later steps use ActiveSheet
                    ' rather than the name.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "VoucherType"
                Catch ex As Exception

                End Try

                ' Binds the open recordset to a QueryTable anchored at A1 of the new sheet.
                Dim Q1 As Microsoft.Office.Interop.Excel.QueryTable = CType(Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objMyCommand, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1")), Microsoft.Office.Interop.Excel.QueryTable)
                ' Replaces the shared cDs field with an empty DataSet; this method puts nothing
                ' into it.
                cDs = New DataSet
                ' Refresh writes one header row and one row per record. Once the data is on the
                ' sheet the connection is no longer needed. Setting it to Nothing makes the
                ' Finally check skip it.
                Q1.Refresh()
                oConnection.Close()
                oConnection = Nothing
                With Globals.ThisAddIn.Application
                    .DisplayAlerts = False
                    ' Selects the header row from A1 to its last filled cell and strips "$" from
                    ' the headers. The next lines then overwrite both headers with fixed text.
                    .Cells(1, 1).select()
                    .ActiveSheet.Range(.Selection, .Selection.End(XlDirection.xlToRight)).Select()
                    .Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart,
        SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False,
        SearchFormat:=False, ReplaceFormat:=False)
                    fields = "$Name as [Name],$_TotalVouchers as [Total Vouchers]"
                    .Cells(1, 1).value = "Name"
                    .Cells(1, 2).value = "Total Vouchers"
                    .ActiveSheet.Range("A2").Select()
                    ' End(xlDown) from A2 stops at the last contiguous filled cell. For example,
                    ' names in A2:A6 select five cells.
                    .ActiveSheet.Range(.Selection, .Selection.End(XlDirection.xlDown)).Select()
                    .Selection.Copy()
                    ' Copied cells arrive as text with one line per cell. Quotes are removed, and
                    ' trimming drops the trailing line break so no empty last item is added.
                    Dim MyString As String = Clipboard.GetText

                    Try
                        MyString = MyString.Replace("""", "").Trim
                    Catch ex As Exception

                    End Try

                    Dim Newloop() As String

                    ' StringSplitOptions.None keeps any empty line between names as an empty combo
                    ' item.
                    Newloop = MyString.Split(New String() {Environment.NewLine}, StringSplitOptions.None)

                    ' Items are appended without clearing the box, so a second call adds every
                    ' name again.
                    For Each t As String In Newloop
                        CboValue1.Items.Add(t)
                    Next

                    ' Making the temporary sheet the only selected one limits the delete to it.
                    ' Alerts are off, so no confirmation appears.
                    TempSheet.Select()
                    .ActiveWindow.SelectedSheets.Delete()
                    .ScreenUpdating = True
                    .DisplayAlerts = True
                End With
            Catch ex As Exception
                EndProgressBar()
                ' On failure after the sheet was created, the sheet is removed, Excel's display
                ' settings are restored and the error text is shown.
                If TempSheet IsNot Nothing Then TempSheet.Delete()
                With Globals.ThisAddIn.Application
                    .ScreenUpdating = True
                    .DisplayAlerts = True
                End With
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            ' Also reached after the inner catch, so the progress bar may be ended twice on that
            ' path.
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        Finally
            ' A failed query or sheet step must not leave the connection open.
            If oConnection IsNot Nothing AndAlso oConnection.State <> 0 Then oConnection.Close()
        End Try

        ' Restores display settings after a normal run or a caught error. The Exit Sub paths above
        ' leave before reaching this.
        With Globals.ThisAddIn.Application


            .ScreenUpdating = True
            .DisplayAlerts = True
        End With
    End Sub

    ''' <summary>
    ''' Same flow as LoadVoucherType, with the names going to CboValue2.
    ''' </summary>
    Private Sub LoadVoucherType1()
        With Globals.ThisAddIn.Application
            .ScreenUpdating = False
            .DisplayAlerts = False
        End With
        Dim oConnection As Object = Nothing, objMyCommand As Object = Nothing
        Try
            Dim fields As String = Nothing, Filter As String = Nothing, From As String = Nothing
            fields = "$Name as [Name],$_TotalVouchers as [Total Vouchers]"
            Filter = "$_TotalVouchers > 0"
            From = "VoucherType"

            STartProgressBar()


            Try
                ' Same bitness check: 4 bytes picks the 32-bit DSN and 8 bytes the 64-bit one.
                If IntPtr.Size = 4 Then
                    oConnection = CreateObject("ADODB.Connection")
                    oConnection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    oConnection = CreateObject("ADODB.Connection")
                    oConnection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Dim nPlatform As Integer = 1
            Try
                objMyCommand = CreateObject("ADODB.Recordset")
                objMyCommand.CursorLocation = 3 'adUseClientBatch
                ' Same voucher-type query, returning only types whose voucher total is above zero.
                objMyCommand.Open("Select " & fields & " from  " & From & " where " & Filter & " ", oConnection, 1, 3)
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Dim TempSheet As Object = Nothing
            Try
                TempSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    ' A duplicate sheet name is ignored here too; the code relies on ActiveSheet.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "VoucherType"
                Catch ex As Exception

                End Try

                Dim Q1 As Microsoft.Office.Interop.Excel.QueryTable = CType(Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objMyCommand, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1")), Microsoft.Office.Interop.Excel.QueryTable)
                cDs = New DataSet
                ' Closing and clearing the connection after Refresh means the Finally block finds
                ' nothing to close on success.
                Q1.Refresh()
                oConnection.Close()
                oConnection = Nothing
                With Globals.ThisAddIn.Application
                    .DisplayAlerts = False
                    .Cells(1, 1).select()
                    .ActiveSheet.Range(.Selection, .Selection.End(XlDirection.xlToRight)).Select()
                    .Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart,
        SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False,
        SearchFormat:=False, ReplaceFormat:=False)
                    fields = "$Name as [Name],$_TotalVouchers as [Total Vouchers]"
                    .Cells(1, 1).value = "Name"
                    .Cells(1, 2).value = "Total Vouchers"
                    .ActiveSheet.Range("A2").Select()
                    ' Selects the names below the header, from A2 down to the last contiguous
                    ' filled cell.
                    .ActiveSheet.Range(.Selection, .Selection.End(XlDirection.xlDown)).Select()
                    .Selection.Copy()
                    Dim MyString As String = Clipboard.GetText

                    Try
                        MyString = MyString.Replace("""", "").Trim
                    Catch ex As Exception

                    End Try

                    Dim Newloop() As String

                    Newloop = MyString.Split(New String() {Environment.NewLine}, StringSplitOptions.None)

                    For Each t As String In Newloop
                        ' Appends to CboValue2 without clearing, so repeated calls duplicate
                        ' entries.
                        CboValue2.Items.Add(t)
                    Next

                    TempSheet.Select()
                    ' Deletes only the temporary sheet, since it was just made the sole selection.
                    .ActiveWindow.SelectedSheets.Delete()
                    .ScreenUpdating = True
                    .DisplayAlerts = True
                End With
            Catch ex As Exception
                EndProgressBar()
                If TempSheet IsNot Nothing Then TempSheet.Delete()
                With Globals.ThisAddIn.Application
                    .ScreenUpdating = True
                    .DisplayAlerts = True
                End With
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        Finally
            ' A failed query or sheet step must not leave the connection open.
            If oConnection IsNot Nothing AndAlso oConnection.State <> 0 Then oConnection.Close()
        End Try

        ' Final restore of screen updating and alerts for the completed or caught-error path.
        With Globals.ThisAddIn.Application


            .ScreenUpdating = True
            .DisplayAlerts = True
        End With
    End Sub


End Class
