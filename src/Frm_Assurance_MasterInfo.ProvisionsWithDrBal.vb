' Builds a worksheet report of Tally ledgers under Provisions with a negative closing balance. It
' opens an ADO connection to Tally's ODBC DSN, runs the query into a client-side recordset, and
' binds that recordset to a QueryTable on a newly added sheet. The connection closes as soon as
' the refresh has copied the rows, so every later step works only on sheet cells. The steps that
' follow (formatting, filtering, column removal, empty check) each run inside their own Try, so
' one failing step does not stop the rest. The method sets the shared CurrentSheetName and cDs
' fields.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.Data
Imports System.Text.RegularExpressions
Imports System.Math
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Net.Mail
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.SqlClient
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Frm_Assurance_MasterInfo

    ''' <summary>
    ''' Reads ledgers under Provisions with a negative closing balance into a new sheet. It then
    ''' formats and filters the rows, drops unticked optional columns, and writes "No Records Found"
    ''' when nothing remains.
    ''' </summary>
    Private Sub ProvisionsWithDrBal()
        Dim CnTally As Object = Nothing

        Try


            Dim cRst As Object
            Dim conn1 As Excel.QueryTable


            ' Tally connection Initialition

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and each bitness has
                ' its own DSN; any other size leaves CnTally as Nothing.
                If IntPtr.Size = 4 Then
                    ' 32-bit.
                    CnTally = CreateObject("ADODB.Connection")
                    CnTally.Open("DSN=" & "TallyODBC_9000" & ";")

                ElseIf IntPtr.Size = 8 Then
                    ' 64-bit.
                    CnTally = CreateObject("ADODB.Connection")
                    CnTally.Open("DSN=" & "TallyODBC64_9000" & ";")
                End If
            Catch ex As Exception

                ' A failed Open means Tally is not reachable, so the method restores screen
                ' updating, tells the user and returns before any sheet is created.
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                ' Any exception from HttpReplace is swallowed so that the report still runs.
                HttpReplace()
            Catch ex As Exception

            End Try


            Try
                cRst = CreateObject("ADODB.Recordset")
                ' Cursor location 3 is ADO's client-side cursor; with it the rows can be read
                ' after the connection closes.
                cRst.CursorLocation = 3
                'Report Query
                cRst.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where ($_PrimaryGroup = 'Provisions' Or $Parent = 'Provisions') And $_ClosingBalance < 0", CnTally, 1, 3)

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception

                ' State 1 is the open state, so Close is called only on a live connection before
                ' the method gives up.
                If CnTally IsNot Nothing AndAlso CnTally.State = 1 Then CnTally.Close()
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try


            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' The added sheet becomes the active sheet, and every later ActiveSheet reference
            ' targets it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                ' Naming fails if a sheet with this name already exists; the catch then appends
                ' the current millisecond (0–999) to get a distinct name, and CurrentSheetName
                ' records whichever name was used.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_ProvisionsWithDrBal"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_ProvisionsWithDrBal" & "_" & Now.Millisecond()
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try

            Try
                Delimiters()

            Catch ex As Exception

            End Try

            'Tally is iterating Sheet1 to Sheet2, Sheet3, so on

            conn1 = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=cRst, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            ' cDs is reset to an empty DataSet here; the query rows go to the sheet, not into this
            ' field.
            cDs = New DataSet

            ' Refresh copies the recordset into the sheet starting at A1 with a header row, after
            ' which the Tally connection is no longer needed.
            conn1.Refresh()
            CnTally.Close
            CnTally = Nothing

            Try

                ' Alerts are turned off so that the column and row deletions below run without
                ' confirmation prompts.
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' This selects the header row from A1 to the last filled cell on its right, so the
                ' "$" prefixes of the Tally field names can be removed.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select

                'replacing $ to ""
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' The four header captions are then written explicitly, whatever the replace
                ' produced.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33


                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' Row 2 is selected first, so the freeze falls below the header row.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                'Make Column D Comma style
                Try
                    ' Closing Balance is in column D, so that column gets the Comma number style
                    ' and right alignment.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select

                    ' With A1 selected, AutoFilter toggles the filter arrows on the header row.
                    Globals.ThisAddIn.Application.Selection.AutoFilter

                Catch ex As Exception

                End Try

                Try
                    Call HormoniseColName()
                    Call HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Dim Rows As Integer
                ' Rows counts the used rows including the header, so 2 means exactly one ledger
                ' row.
                Rows = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count


                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' With a single ledger, the balance is read as text; a negative number keeps
                    ' its minus sign, so a row with no "-" is deleted.
                    If Rows = 2 Then
                        Dim sVal3 As String

                        sVal3 = Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Value


                        If sVal3.Contains("-") = False Then
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & Rows & "").Select
                            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                        End If
                    Else

                        Try

                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
                            ' This helper formula in column E flags negative balances. For
                            ' example, with Rows = 5 the offset is 3, so from E2 the reference
                            ' spans D2:D5, and the autofill then copies the formula down to E5.
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=IF(RC[-1]:R[" & Rows - 2 & "]C[-1]<0,TRUE,FALSE)"
                            'CopySpecific Entire Range
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
                            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & Rows))
                            'Create Filter and copy Key Column
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & Rows & "").Select
                            Globals.ThisAddIn.Application.Selection.Copy
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
                            ' Pasting values over the formulas leaves literal TRUE/FALSE cells,
                            ' which the Find below can match.
                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                            Globals.ThisAddIn.Application.CutCopyMode = False

                            Try
                                ' Find returns Nothing when no cell holds False, so Select throws.
                                ' The catch then drops the helper column and skips the
                                ' filter-and-delete step, because every balance is negative.
                                Globals.ThisAddIn.Application.Selection.Find(What:="False", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                            Catch ex As Exception
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                                GoTo SelectFirstCell
                            End Try
                            ' Once the helper column has served its check, it is removed before
                            ' filtering.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()

                        Catch ex As Exception
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                        End Try

                        'Delete Key Coulmn and Add filter

                        Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & Rows & "").Select
                        ' The filter on column D shows only balances above zero. With the filter
                        ' applied, deleting the selected rows 2 to Rows removes just those visible
                        ' positive rows.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$D$" & Rows & "").AutoFilter(4, ">0", Excel.XlAutoFilterOperator.xlAnd)
                        Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)

                    End If

SelectFirstCell:
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    ' ShowAllData clears the filter criteria so the kept rows are visible again;
                    ' it throws when no filter is active, and that exception is caught.
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
                Catch ex As Exception

                End Try


                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Primary Group (C) is deleted before Parent (B). Deleting B first would shift
                    ' Primary Group into B and make the C deletion remove Closing Balance.
                    If Chk_PrimaryGroup.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete
                    End If
                    If Chk_Parent.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete
                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try


                Try
                    ' Row 2 is treated as empty when columns A to E are all blank. After optional
                    ' columns have been deleted, the extra columns checked are simply blank.
                    If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then

                        ' A1:XFD1048576 covers the whole worksheet grid, so the header row is
                        ' cleared as well before the message is written.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns().Autofit()
                    End If
                Catch ex As Exception

                End Try


                ' The sheet is left with A1 selected and alerts still switched off.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False

            Catch ex As Exception


                ' A failure during formatting ends the progress bar and restores alerts without
                ' showing a message.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub

            End Try

        Catch ex As Exception

            ' Any other failure closes a still-open connection and shows the exception message to
            ' the user.
            If CnTally IsNot Nothing AndAlso CnTally.State = 1 Then CnTally.Close()
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
    End Sub

End Class
