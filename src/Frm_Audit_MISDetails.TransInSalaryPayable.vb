' Pulls Tally ledgers whose name or parent contains "Salary Payable" and whose closing balance is
' nonzero into a new worksheet of the active workbook, then shapes it into a filtered report.
' TransInSalaryPayable opens an ADO connection through the Tally ODBC DSN that matches the process
' bitness, runs the query into a recordset, and binds that recordset to an Excel QueryTable on a
' freshly added sheet. It closes both ADO objects once the data is on the sheet, then fixes
' headers, formats, optional columns and the empty case. FreeSheetName and SheetNameExists supply
' an unused sheet name when the fixed one is taken. A failed connection or query ends the import
' early with a message, and ScreenUpdating is set back to True.
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.Threading.ThreadState

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    'Audit_MIS_Details
    Private Sub TransInSalaryPayable()
        ' Transaction in Salary payable

        Try

            ' Both ADO objects are declared As Object and created by ProgID, so every call on them
            ' is late bound.
            Dim cADOCon As Object
            Dim cADORs As Object
            cADOCon = Nothing
            cADORs = Nothing
            ' A 32-bit process reports 4 and a 64-bit process reports 8, and each must use the
            ' ODBC DSN built for its own bitness.
            If IntPtr.Size = 4 Then
                Try
                    cADOCon = CreateObject("ADODB.Connection")
                    cADOCon.Open("DSN=TallyODBC_9000;")
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

            ElseIf IntPtr.Size = 8 Then
                Try
                    cADOCon = CreateObject("ADODB.Connection")
                    cADOCon.Open("DSN=TallyODBC64_9000;")
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
            End If

            Try
                ' Any failure inside HttpReplace is swallowed here and at each later call, so it
                ' never stops the import.
                HttpReplace()
            Catch ex As Exception

            End Try

            Dim iCrow As Integer = 1
            Try
                cADORs = CreateObject("ADODB.Recordset")
                ' 3 is the ADO client-side cursor; the 1 and 3 passed to Open are a keyset cursor
                ' and optimistic locking.
                cADORs.CursorLocation = 3
                ' Contains matches a substring, so a ledger counts if either its own name or its
                ' parent group includes the phrase, and ledgers with a zero balance are left out.
                cADORs.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where ($Parent Contains 'Salary Payable' Or $Name Contains 'Salary Payable') And $_ClosingBalance <> 0", cADOCon, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' The connection opened but the query failed, so the connection is closed before
                ' the early exit.
                cADOCon.Close()
                cADOCon = Nothing
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' Sheets.Add makes the new sheet active, and every later ActiveSheet call relies on it
            ' staying active.
            With Globals.ThisAddIn.Application.ActiveWorkbook
                .Sheets.Add()
            End With

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_TransInSalaryPayable"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                ' The fixed name fails if that sheet already exists; appending the current
                ' millisecond (0 to 999), moved on past any name already taken, gives a second
                ' run a different name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = FreeSheetName("LL_TransInSalaryPayable_")
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try

            Dim qt As Excel.QueryTable
            Try
                ' The QueryTable writes the recordset's field names into row 1 and the rows below
                ' them, starting at A1 of the active sheet.
                qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=cADORs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                qt.Refresh()
            Catch ex As Exception
                ' Both ADO objects are closed before rethrowing, so the outer handler shows the
                ' error without leaving a connection open.
                cADORs.Close()
                cADOCon.Close()
                Throw
            End Try
            'Clear Var
            cADORs.Close()
            ' The rows already sit on the sheet after Refresh, so the recordset and connection are
            ' no longer needed.
            cADORs = Nothing
            cADOCon.Close()
            cADOCon = Nothing
            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' This range runs from A1 right to the last filled cell of the header row, and the
                ' "$" field prefixes in it are stripped.
                Dim firstrow1 = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                firstrow1.Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' Replace Column Header
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"

                ' The sheet tab is coloured so that this report can be told apart from other
                ' sheets.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                'freeze
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                ' Row 2 is selected first because freezing panes fixes everything above the
                ' selected row, which keeps the header visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                With Globals.ThisAddIn.Application.ActiveSheet
                    .Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    .Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    .cells(1, 1).EntireRow.font.bold = True
                    .columns.autofit
                End With

                Try
                    ' Column D holds Closing Balance, which gets the Comma style and right
                    ' alignment.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try
                Try
                    ' These run before the optional columns are deleted, so they still see all
                    ' four columns.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    ' C is removed before B on purpose: deleting B first would shift Primary Group
                    ' into B and Closing Balance into C, and the C delete would then remove the
                    ' balances.
                    If Chk_PrimaryGroup.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
                    End If

                    If Chk_Parent.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete()
                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Catch ex As Exception
                End Try

                Try
                    ' Empty cells in row 2 from A to E mean the query returned no rows, so the
                    ' sheet is wiped and left with a single message.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        ' A1:XFD1048576 covers the whole grid of a current-format worksheet.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False

            Catch ex As Exception
                ' A formatting failure only ends the progress bar and turns alerts back on, and
                ' the data already written stays on the sheet.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

        Catch ex As Exception
            ' This also catches the rethrow from a failed Refresh and shows its message.
            EndProgressBar()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' The prefix and the current millisecond (0 to 999), counted on (after 999 comes 0) past any
    ''' sheet name already taken in the active workbook, so the suffix keeps at most three digits.
    ''' </summary>
    Private Function FreeSheetName(ByVal sPrefix As String) As String
        ' The millisecond start spreads the first guess over 0 to 999. For example, if _998 and
        ' _999 are taken, the loop checks 998, then 999, then wraps to 0 and returns prefix_0.
        Dim iSuffix As Integer = Now.Millisecond
        ' The loop makes at most 999 checks and returns whichever suffix it reached when it stops.
        For iTry As Integer = 1 To 999
            If Not SheetNameExists(sPrefix & iSuffix) Then Exit For
            iSuffix = (iSuffix + 1) Mod 1000
        Next
        Return sPrefix & iSuffix
    End Function

    Private Function SheetNameExists(ByVal sName As String) As Boolean
        For Each ws As Object In Globals.ThisAddIn.Application.ActiveWorkbook.Sheets
            ' Excel treats sheet names that differ only in case as the same name, so the match
            ' ignores case.
            If String.Equals(CStr(ws.Name), sName, StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function
End Class
