' Fills the ledger combo box, the ledger checklist and the combo's autocomplete list with ledger
' names read through an ODBC data source. The Rb_All_Ledgers radio button chooses the source
' table, and both branches then follow the same path. They open an ADO connection whose DSN
' matches the process bitness, open a recordset and land it on a temporary Excel worksheet through
' a query table. They then copy the name column through the clipboard and add each new, non-empty
' line. Excel's ScreenUpdating and DisplayAlerts stay off while the workbook is changed, and are
' switched back on before any early return or at the end.
Imports System.Data.OleDb
Imports System.Math
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports PRISAREX_PF
Imports System.CodeDom.Compiler
Imports System.Data
Partial Public Class Frm_IncomeExpenditure_Monthly
    Inherits System.Windows.Forms.Form

    Sub LoadValidLedger()
        STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The two controls, lst and MySource are all cleared first, so each call rebuilds the
        ' lists rather than appending to the previous load.
        Cbo_LedgerName.Items.Clear()
        Chk_SelectLedger.Items.Clear()
        lst.Clear()
        MySource.Clear()
        ' The placeholder takes index 0 of the combo only, not the checklist. A ledger whose name
        ' equals this text would be skipped later by the Contains test.
        Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")
        ' The checked radio button selects the ListofAllLedgers table; otherwise the
        ' LedgerUnderExpensesGroup table is read by an otherwise identical block.
        If Rb_All_Ledgers.Checked = True Then
            Dim DBconnection1 As Object = Nothing
            Try
                Dim Columns As String = Nothing
                Dim Criteria As String = Nothing
                Dim DataSourceName As String = Nothing
                Columns = "$Name as [Name]"
                DataSourceName = "ListofAllLedgers"
                Dim DBRecordset1 As Object = Nothing
                Dim Cunt As Integer
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                    ' chosen matches the driver bitness Excel is running under.
                    If IntPtr.Size = 4 Then
                        DBconnection1 = CreateObject("ADODB.Connection")
                        DBconnection1.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        DBconnection1 = CreateObject("ADODB.Connection")
                        DBconnection1.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    ' Any failure to open the connection ends the load here, after switching the
                    ' Excel flags back on, because Return skips the restore at the end of the
                    ' method.
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End Try
                Cunt = 1
                Try
                    DBRecordset1 = CreateObject("ADODB.Recordset")
                    DBRecordset1.CursorLocation = 3 'adUseClient
                    ' A client-side cursor with keyset (1) and optimistic-lock (3) settings is
                    ' opened on a single aliased column. The recordset is then handed directly to
                    ' Excel as a query table source.
                    DBRecordset1.Open("Select " & Columns & " From  " & DataSourceName & "", DBconnection1, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch Err As Exception
                    ' The connection is open at this point, so it is closed before returning. The
                    ' recordset was never opened.
                    DBconnection1.Close()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                ' Both flags are set off again before the workbook is changed, so the sheet insert
                ' and the later deletes run without redraws or prompts.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' Sheets.Add makes the new sheet active. The code below relies on this by
                ' addressing the query table sheet through ActiveSheet.index.
                Dim TempSheet1 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    ' Renaming fails if a sheet called Ledgers already exists. The error is
                    ' swallowed, and the sheet keeps Excel's default name, which the rest of the
                    ' method never depends on.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledgers"
                Catch ex As Exception
                End Try
                ' The recordset rows are written starting at A1 of the temporary sheet, with the
                ' field header in row 1 and ledger names from row 2 down.
                With Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=DBRecordset1, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                    GlobalVariable1.cDs = New DataSet
                    Try
                        .Refresh()
                    Catch
                        ' If the refresh fails, the temporary sheet is removed before the error is
                        ' rethrown to the outer handler. That handler closes the connection and
                        ' shows the message.
                        TempSheet1.Delete()
                        Throw
                    End Try
                End With
                ' The connection is closed only after Refresh, because the query table reads the
                ' recordset through it.
                DBconnection1.Close()
                DBconnection1 = Nothing
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    ' The selection runs from A1 to the last contiguous filled cell of row 1, so
                    ' "$" is stripped only from the header cells.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$",
                    Replacement:="",
                    LookAt:=Excel.XlLookAt.xlPart,
                    SearchOrder:=Excel.XlSearchOrder.xlByRows,
                    MatchCase:=False,
                    SearchFormat:=False,
                    ReplaceFormat:=False)
                    Columns = "$Name as [Name]"
                    ' A1 is overwritten with "Name" whatever header the query table produced.
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                    ' The selection runs from A2 down to the last contiguous filled cell, which is
                    ' the block of ledger names.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                    Globals.ThisAddIn.Application.Selection.Copy
                    ' Excel puts the copied cells on the clipboard as text, one cell per line,
                    ' each line ending with CRLF. For example, cells Cash and Bank arrive as
                    ' "Cash\r\nBank\r\n".
                    Dim e As String = Clipboard.GetText()
                    Try
                        ' All double quotes are removed, including any inside a name. Trim then
                        ' drops the trailing CRLF, so the example becomes "Cash\r\nBank" with no
                        ' empty final element after the split.
                        e = e.Replace(ControlChars.Quote, "").Trim()
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                    Try
                        ' In VB, comparing a String to Nothing is also true for "", so an empty
                        ' clipboard skips the whole add loop. The placeholder is still selected
                        ' below.
                        If e = Nothing Then
                        Else
                            ' Splitting on Environment.NewLine (CRLF) turns "Cash\r\nBank" into
                            ' {"Cash", "Bank"}.
                            Dim CommaSeperatedStrings As String() = e.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                            For Each s As String In CommaSeperatedStrings
                                ' The test is against the combo's items, and the combo, the
                                ' checklist and lst are always filled together. A duplicate name
                                ' therefore enters none of the three.
                                If Cbo_LedgerName.Items.Contains(s) Then
                                Else
                                    ' Empty lines, such as a blank cell inside the copied range,
                                    ' equal Nothing under VB string comparison and are skipped.
                                    If s = Nothing Then
                                    Else
                                        Chk_SelectLedger.Items.Add(s)
                                        Cbo_LedgerName.Items.Add(s)
                                        lst.Add(s)
                                    End If
                                End If
                            Next
                            Try
                                ' MySource was cleared at the start, so after AddRange it holds
                                ' exactly this load's names in the order they were read.
                                MySource.AddRange(lst.ToArray)
                                Cbo_LedgerName.AutoCompleteCustomSource = MySource
                                Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                                Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
                            Catch ex As Exception

                            End Try
                        End If
                        ' Index 0 is the placeholder added at the top, so the combo always starts
                        ' on it after a reload.
                        Cbo_LedgerName.SelectedIndex = 0
                    Catch ex As Exception
                    End Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' The temporary sheet is selected so that deleting the selected sheets removes
                    ' only that sheet. DisplayAlerts is off just before this, so Excel does not
                    ' ask for confirmation.
                    TempSheet1.Select()
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                    EndProgressBar()
                Catch ex As Exception
                    EndProgressBar()
                    ' On any failure after the query table was filled, the temporary sheet is
                    ' handed to DeleteTempSheet, so the workbook does not keep the helper sheet.
                    DeleteTempSheet(TempSheet1)
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                EndProgressBar()

            Catch ex As Exception
                EndProgressBar()
                ' The connection may already be Nothing (closed after Refresh) or closed (State
                ' 0), so Close runs only when it is still open.
                If DBconnection1 IsNot Nothing AndAlso DBconnection1.State <> 0 Then DBconnection1.Close()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        Else
            ' This branch reads the LedgerUnderExpensesGroup table and repeats the all-ledgers
            ' steps. It has the same early returns, temporary sheet, clipboard parsing and
            ' duplicate and empty-line filtering.
            Dim DBconnection1 As Object = Nothing
            Try

                Dim Columns As String = Nothing
                Dim Criteria As String = Nothing
                Dim DataSourceName As String = Nothing
                Columns = "$Name as [Name]"
                DataSourceName = "LedgerUnderExpensesGroup"
                Dim DBRecordset1 As Object = Nothing
                Dim Cunt As Integer
                Try
                    If IntPtr.Size = 4 Then
                        DBconnection1 = CreateObject("ADODB.Connection")
                        DBconnection1.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        DBconnection1 = CreateObject("ADODB.Connection")
                        DBconnection1.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End Try
                Cunt = 1
                Try
                    DBRecordset1 = CreateObject("ADODB.Recordset")
                    DBRecordset1.CursorLocation = 3 'adUseClient
                    DBRecordset1.Open("Select " & Columns & " From  " & DataSourceName & "", DBconnection1, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch Err As Exception
                    DBconnection1.Close()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' As in the other branch, the added sheet becomes active, and the query table
                ' below targets it through ActiveSheet.index.
                Dim TempSheet2 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledgers"
                Catch ex As Exception

                End Try

                With Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=DBRecordset1, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                    GlobalVariable1.cDs = New DataSet
                    Try
                        .Refresh()
                    Catch
                        ' The temporary sheet is removed before rethrowing, and the outer handler
                        ' closes the connection and reports the error.
                        TempSheet2.Delete()
                        Throw
                    End Try
                End With
                DBconnection1.Close()
                DBconnection1 = Nothing
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$",
                     Replacement:="",
                     LookAt:=Excel.XlLookAt.xlPart,
                     SearchOrder:=Excel.XlSearchOrder.xlByRows,
                     MatchCase:=False,
                     SearchFormat:=False,
                     ReplaceFormat:=False)

                    Columns = "$Name as [Name]"
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                    Globals.ThisAddIn.Application.Selection.Copy
                    Dim f As String = Clipboard.GetText()
                    Try
                        ' The quotes are stripped and the trailing CRLF is trimmed, so the split
                        ' below yields no empty last element.
                        f = f.Replace(ControlChars.Quote, "").Trim()
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                    Try
                        If f = Nothing Then
                        Else
                            ' Each CRLF-separated line is one cell from column A below the header.
                            Dim CommaSeperatedStrings As String() = f.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                            For Each s As String In CommaSeperatedStrings
                                If Cbo_LedgerName.Items.Contains(s) Then
                                Else
                                    ' Blank lines are skipped. Names already in the combo,
                                    ' including the placeholder text, are not added a second time.
                                    If s = Nothing Then
                                    Else
                                        Chk_SelectLedger.Items.Add(s)
                                        Cbo_LedgerName.Items.Add(s)
                                        lst.Add(s)
                                    End If
                                End If
                            Next
                            Try
                                MySource.AddRange(lst.ToArray)
                                Cbo_LedgerName.AutoCompleteCustomSource = MySource
                                Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                                Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
                            Catch ex As Exception

                            End Try
                        End If
                        ' The combo is reset to the placeholder at index 0 even when no names were
                        ' loaded.
                        Cbo_LedgerName.SelectedIndex = 0
                    Catch ex As Exception

                    End Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Selecting the temporary sheet first limits the delete of the selected sheets
                    ' to it alone.
                    TempSheet2.Select()
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                    EndProgressBar()

                Catch ex As Exception
                    EndProgressBar()
                    DeleteTempSheet(TempSheet2)
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
                ' The close is guarded because the connection is set to Nothing once the query
                ' table refresh succeeds.
                If DBconnection1 IsNot Nothing AndAlso DBconnection1.State <> 0 Then DBconnection1.Close()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
        ' This restore runs after both branches on every path that did not return early, including
        ' the paths that went through the catch handlers above.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

End Class
