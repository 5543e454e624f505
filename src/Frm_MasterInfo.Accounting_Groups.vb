' Exports the accounting groups master from an ODBC accounting source into a new Excel worksheet,
' then formats the result. The field list comes from either a fixed default list or the user's
' chosen fields. An ADO connection and recordset fetch the rows, and a QueryTable bound to that
' recordset writes them from A1. The connection must open before the recordset, and both are
' closed once the QueryTable has refreshed. Later steps act on the active sheet, so they rely on
' the new sheet staying active.
Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Drawing
Imports WINCER_PF
Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Nested Try blocks report each failure stage separately. The outermost Catch only ends the
    ''' progress bar, so any other error ends the export without a message.
    ''' </summary>
    Sub Accounting_Groups()

        Try
            'Get Values of Form Controls
            Dim SOW_Fields As String = Nothing
            Dim Include_Fields As String = Nothing
            Dim qt As Excel.QueryTable
            ' The default list aliases most fields with bracketed names. The trailing fields, from
            ' $CreatedDate on, have no alias, so their headers arrive with "$" and are cleaned up
            ' after the load.
            If Rb_Default.Checked = True Then

                SOW_Fields = "$Name as [Name],$Parent as [Parent],$_PrimaryGroup as [Primary Group],$_GrandParent as [Grand Parent],$_OpeningBalance as [Opening Balance],$_ClosingBalance as [Closing Balance],$_DebitOpeningBalance as [Debit Opening Balance],$_DebitTotals as [Debit Totals],$_DebitClosingBalance as [Debit Closing Balance],$_CreditOpeningBalance as [Credit Opening Balance],$_CreditTotals as [Credit Totals],$_CreditClosingBalance as [Credit Closing Balance],$_OverdueBills as [Overdue Bills],$_CashInFlow as [Cash InFlow],$_CashOutFlow as [Cash OutFlow],$_ThisYearBalance as [This Year Balance],$_PrevYearBalance as [Previous Year Balance],$_ThisQuarterBalance as [This Quarter Balance],$_PrevQuarterBalance as [Previous Quarter Balance],$CreatedDate,$CreatedBy,$AlteredOn,$AlteredBy,$$Alias,$TypeOfUpdateActivity, $ObjectUpdateAction, $IsDeleted, $IsSecurityOnWhenEntered, $UpdatedDateTime"

            ElseIf Rb_Display_Flds.Checked = True Then
                ' Each selected field is appended with a trailing comma. For example,
                ' {"$Name","$Parent"} gives "$Name,$Parent,", which the TrimEnd below cuts to
                ' "$Name,$Parent".
                For j As Integer = 0 To TCAAT_DisplayFldList1.Count - 1
                    SOW_Fields = SOW_Fields & TCAAT_DisplayFldList1(j).ToString & ","
                Next
                ' An empty selection list means the loop never runs, so SOW_Fields is still
                ' Nothing and the export stops before any connection is made.
                If SOW_Fields Is Nothing Then
                    MessageBox.Show("Please select at least one field to display.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                SOW_Fields = SOW_Fields.TrimEnd(CChar(","))

            End If


            Include_Fields = "Groups"
            ' The progress indicator is shown here, so every exit path after this point calls
            ' EndProgressBar.
            processThread.Show("Loading Ledger Groups Results...Please Wait")
            'check Tally opening

            Dim MyConnection = Nothing
            Dim ds = Nothing

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. ODBC DSNs are
                ' registered per bitness, so the DSN must match the running process.
                If IntPtr.Size = 4 Then
                    MyConnection = CreateObject("ADODB.Connection")
                    MyConnection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    MyConnection = CreateObject("ADODB.Connection")
                    MyConnection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Any failure to open the DSN is reported as the source application not being
                ' open.
                GlobalVariable1.EndProgressBar()

                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub

            End Try

            Try
                ' Errors from HttpReplace are swallowed, so the export goes on whatever it does.
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            Dim lptr As Integer = 1
            Try
                ' CursorLocation 3 is ADO's client-side cursor. The SQL is plain concatenation,
                ' e.g. "Select $Name,$Parent from  Groups ".
                ds = CreateObject("ADODB.Recordset")
                ds.CursorLocation = 3
                ds.Open("Select " & SOW_Fields & " from  " & Include_Fields & " ", MyConnection, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' The connection is already open here, so it is closed before leaving.
                ' ScreenUpdating is also restored.
                GlobalVariable1.EndProgressBar()
                MyConnection.Close()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            GFName = "Ledger Groups"
            Try
            ' Sheets.Add makes the new sheet the active one, and every ActiveSheet call below
            ' depends on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming throws if a sheet with this name already exists. The fallback appends
                ' the current millisecond, e.g. "Mst_All_LedgerGroups_437".
                Globals.ThisAddIn.Application.ActiveSheet.name = "Mst_All_LedgerGroups"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name()

            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.name = "Mst_All_LedgerGroups" & "_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name()
            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try

            ' The QueryTable is bound directly to the open ADO recordset. Refresh copies the field
            ' names into row 1 and the records below them.
            qt = Globals.ThisAddIn.Application.ActiveSheet.QueryTables.Add(Connection:=ds, Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("A1"))
            ' cDs is replaced with a new, empty DataSet on every run.
            cDs = New DataSet()
            qt.Refresh()

            Finally
                ' The Finally block releases the recordset and the connection whether the sheet
                ' steps succeed or throw. The data has already been copied by Refresh, so closing
                ' here loses nothing.
                ds.Close()
                MyConnection.Close()
                MyConnection = Nothing
            End Try


            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()

                ' This selects row 1 from A1 to the last contiguous header. The Replace then
                ' strips every "$", e.g. "$CreatedDate" becomes "CreatedDate" and "$$Alias"
                ' becomes "Alias".
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' In default mode the headers are overwritten by position, columns 1 to 29,
                ' matching the order of the default field list. Changing that list means changing
                ' these labels in step. Display-field mode keeps the stripped field names.
                If Rb_Default.Checked = True Then
                    'Header Alignment
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Grand Parent"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "Opening Balance"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "Closing Balance"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "Debit Opening Balance"
                    Globals.ThisAddIn.Application.Cells(1, 8).value = "Debit Totals"
                    Globals.ThisAddIn.Application.Cells(1, 9).value = "Debit Closing Balance"
                    Globals.ThisAddIn.Application.Cells(1, 10).value = "Credit Opening Balance"
                    Globals.ThisAddIn.Application.Cells(1, 11).value = "Credit Totals"
                    Globals.ThisAddIn.Application.Cells(1, 12).value = "Credit Closing Balance"
                    Globals.ThisAddIn.Application.Cells(1, 13).value = "Overdue Bills"
                    Globals.ThisAddIn.Application.Cells(1, 14).value = "Cash InFlow"
                    Globals.ThisAddIn.Application.Cells(1, 15).value = "Cash OutFlow"
                    Globals.ThisAddIn.Application.Cells(1, 16).value = "This Year Balance"
                    Globals.ThisAddIn.Application.Cells(1, 17).value = "Previous Year Balance"
                    Globals.ThisAddIn.Application.Cells(1, 18).value = "This Quarter Balance"
                    Globals.ThisAddIn.Application.Cells(1, 19).value = "Previous Quarter Balance"
                    Globals.ThisAddIn.Application.Cells(1, 20).value = "Created On"
                    Globals.ThisAddIn.Application.Cells(1, 21).value = "Created By"
                    Globals.ThisAddIn.Application.Cells(1, 22).value = "Altered On"
                    Globals.ThisAddIn.Application.Cells(1, 23).value = "Altered By"
                    Globals.ThisAddIn.Application.Cells(1, 24).value = "Alias"
                    Globals.ThisAddIn.Application.Cells(1, 25).value = "TypeOfUpdateActivity"
                    Globals.ThisAddIn.Application.Cells(1, 26).value = "ObjectUpdateAction"
                    Globals.ThisAddIn.Application.Cells(1, 27).value = "Deleted"
                    Globals.ThisAddIn.Application.Cells(1, 28).value = "SecurityOnWhenEntered"
                    Globals.ThisAddIn.Application.Cells(1, 29).value = "UpdatedDateTime"
                End If

                'End of default
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                ' Columns are autofitted here and again after the header row turns bold, because
                ' bold text can widen the headers.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes freezes the panes above it, so header
                ' row 1 stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' Columns E to T (5 to 20) and V (22) are right-aligned across their whole
                    ' height. In default layout that covers Opening Balance through Created On,
                    ' plus Altered On.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("E2:T2").Select
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("V2").Select
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Catch ex As Exception

                End Try

                Try
                    ' Columns B to S (2 to 19) get the workbook's built-in "Comma" number style. A
                    ' missing style raises an error that is swallowed.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:S").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try
                Try
                    ' AutoFilter is applied to the region around A1, which puts filter buttons on
                    ' the header row.
                    Globals.ThisAddIn.Application.Range("A1").Select
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                Catch ex As Exception

                End Try
                Try
                    ' Failures in the column-name and sheet-name helpers are ignored, so the sheet
                    ' stays as loaded.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' An empty result is detected when the first five cells of row 2 are all
                    ' empty. Because And does not short-circuit, all five cells are always read.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing _
                  And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing _
                  And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing _
                  And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing _
                  And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        ' A1:XFD1048576 is the full grid of an .xlsx sheet, so the whole sheet,
                        ' headers included, is cleared before the message is written.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception

                End Try
                Try
                    ' Sorting runs even after the "No Records Found" replacement, and any error it
                    ' raises is swallowed.
                    Sorting_Data()
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                ' On success, alerts are left switched off. Only the Catch below turns them back
                ' on.
                Globals.ThisAddIn.Application.DisplayAlerts = False

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            ' This catches failures from anywhere in the export, including the field-list step,
            ' and only closes the progress indicator.
            GlobalVariable1.EndProgressBar()
        End Try


    End Sub


End Class
