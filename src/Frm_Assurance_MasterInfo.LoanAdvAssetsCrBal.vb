' Lists ledgers from an ODBC data source whose primary group is 'Loans & Advances (Asset)' and
' whose closing balance is above zero, and writes them onto a new worksheet through an Excel
' QueryTable. Control runs in a fixed order: open the connection, open the recordset, add and name
' the sheet, refresh the QueryTable, close both ADO objects, then format, prune rows, drop
' optional columns and handle an empty result. Every step after the sheet is added works through
' ActiveSheet and Selection, so the new sheet must stay active throughout. The sheet's final name
' is stored in the shared CurrentSheetName.
Imports Microsoft.Office.Interop
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Text.RegularExpressions
Imports System.Data.OleDb
Imports System.Management
Imports Microsoft.Office.Interop.Excel
Imports System.Data.Odbc
Imports Excel = Microsoft.Office.Interop.Excel


Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    Private Sub LoanAdvAssetsCrBal()
        Try
            Dim objqt As Excel.QueryTable
            Dim con1 As Object = Nothing
            Dim oRs As Object = Nothing
            Dim flg As Integer

            Try
                ' The DSN must match the process bitness: IntPtr.Size is 4 in a 32-bit process and
                ' 8 in a 64-bit one, and each size opens its own DSN.
                If IntPtr.Size = 4 Then
                    con1 = CreateObject("ADODB.Connection")
                    con1.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    con1 = CreateObject("ADODB.Connection")
                    con1.Open("DSN=TallyODBC64_9000;")
                Else
                    Exit Try
                End If
            Catch ex As Exception
                ' A failed connect ends the progress bar and turns screen updating back on before
                ' leaving, so Excel is not left frozen.
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                ' Any failure here is swallowed so it cannot stop the export.
                HttpReplace()
            Catch ex As Exception
            End Try

            flg = 1
            Try
                oRs = CreateObject("ADODB.Recordset")
                ' In ADO, 3 is adUseClient, a client-side cursor. In the Open call below, 1 and 3
                ' are adOpenKeyset and adLockOptimistic.
                oRs.CursorLocation = 3

                ' The query already keeps only balances above zero, and the aliases set the column
                ' order A to D that the rest of the method relies on, with column D holding the
                ' closing balance.
                oRs.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $_PrimaryGroup = 'Loans & Advances (Asset)' And $_ClosingBalance > 0", con1, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                EndProgressBar()
                If con1 IsNot Nothing Then con1.Close()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' Sheets.Add makes the new sheet the active one, which is what all later ActiveSheet
            ' references target.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_LoanAdvAssetsWithCrBal"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                ' If the fixed name cannot be set, for example because a sheet already has it, the
                ' current millisecond (0 to 999) is appended, giving names such as
                ' LL_LoanAdvAssetsWithCrBal_417.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_LoanAdvAssetsWithCrBal" & "_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            Try
                ' The QueryTable is bound to the open recordset with its output starting at A1,
                ' and Refresh copies the rows into the sheet.
                objqt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=oRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet()
                objqt.Refresh()
            Finally
                ' The Finally closes the recordset and the connection whether or not Refresh
                ' succeeded. A Refresh error then goes to the catch that ends the progress bar.
                oRs.Close()
                con1.Close()
                con1 = Nothing
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                ' Header cells can carry a "$" from the field expressions. Stripping it from row 1
                ' up to the last contiguous header cell is followed by writing fixed header text
                ' anyway.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                ' Row 2 is selected first so that freezing panes locks only the header row.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select
                    ' The Comma style is applied only to column D, which holds the closing
                    ' balance, and the column is right-aligned to read as numbers.
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select
                    ' The AutoFilter turned on here is what ShowAllData clears after the pruning
                    ' below.
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                Catch ex As Exception
                End Try
                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try

                Dim intRowCount As Integer
                ' The count includes the header row, so 2 means exactly one data row.
                intRowCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    If intRowCount = 2 Then
                        ' With a single data row, the row is deleted when the text of D2 contains
                        ' a minus sign, with no helper column needed.
                        If CStr(Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Value).Contains("-") Then

                            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & intRowCount & "").Select
                            Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
                        End If
                    Else
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
                            ' E2 gets a helper TRUE/FALSE test on column D. With intRowCount = 10,
                            ' R[8] makes the reference from E2 cover D2:D10, and AutoFill shifts
                            ' the relative reference for each later row.
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=IF(RC[-1]:R[" & intRowCount - 2 & "]C[-1]>0,TRUE,FALSE)"
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
                            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & intRowCount & ""))
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & intRowCount & "").Select
                            Globals.ThisAddIn.Application.Selection.Copy()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
                            ' Pasting values turns the formulas into fixed TRUE/FALSE values, so
                            ' the Find below matches the literal text.
                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                            Globals.ThisAddIn.Application.CutCopyMode = False
                            Try
                                ' When no row reads False, Find returns Nothing and .Select
                                ' throws. The catch then removes the helper column and jumps past
                                ' the negative-balance deletion.
                                Globals.ThisAddIn.Application.Selection.Find(What:="False", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                            Catch ex As Exception
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete
                                GoTo MinskipCleDelete
                            End Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete
                        Catch ex As Exception
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete
                        End Try
                        ' Rows 2 to the last are selected before the filter is applied, so the
                        ' Delete removes the rows left visible, those whose column D is below
                        ' zero.
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & intRowCount & "").Select
                        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$D$" & intRowCount & "").AutoFilter(Field:=4, Criteria1:="<0", Operator:=XlAutoFilterOperator.xlAnd)
                        Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
                    End If

MinskipCleDelete:

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    ' ShowAllData clears the filter so that every remaining row shows again. Any
                    ' error from this block is ignored.
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData
                Catch ex As Exception
                End Try

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Column C is deleted before column B; deleting B first would shift Primary
                    ' Group into B and the wrong column would go.
                    If Chk_PrimaryGroup.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").delete
                    End If
                    If Chk_Parent.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").delete
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Catch ex As Exception
                End Try

                Try
                    ' An empty row 2 across columns A to E means no data rows survived, so the
                    ' whole grid is cleared and a single message is left in A1.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                EndProgressBar()
                ' Only this error path turns alerts back on; the normal path above leaves them
                ' off.
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

        Catch ex As Exception
            ' Errors not caught by the inner blocks are shown to the user with their message text.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
