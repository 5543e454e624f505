' Imports one list from an accounting server through a local ODBC data source and writes it to a
' new, formatted Excel worksheet, for a menu button click. After the user confirms, the handler
' opens an ADO connection whose DSN matches the process bitness, and opens a client-side recordset
' over a 17-column query. It can record the run through shared activity-log fields, then adds a
' sheet and binds a QueryTable to the recordset at A1. After refreshing, it rewrites the header
' row and applies alignment, number styles, a frozen header and an AutoFilter. Every exit path
' turns ScreenUpdating and DisplayAlerts back on after they are switched off at the start.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Core
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports Microsoft.Win32

Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    ''' <summary>
    ''' Runs on the Click event of the Inven_Godowns command bar button; CancelDefault is left
    ''' untouched.
    ''' </summary>
    Private Sub Inven_Godowns_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Inven_Godowns.Click

        ' This outer Try swallows any exception without a message, so a failure outside the inner
        ' handlers ends the import silently.
        Try
            Dim result As Integer = MessageBox.Show("Do you want to import ""List of Godowns"" from Tally? ", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            ' The comparison evaluates to True only when the user picked Yes; any other answer
            ' falls to the Else branch, which just restores the application flags.
            If result = DialogResult.Yes = True Then
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim Db As Object = Nothing
                Try

                    Dim strName As String = Nothing
                    Dim strSQL As String = Nothing

                    ' The select list has 17 fields, and the aliases become the QueryTable's
                    ' column names; the header cells written later must stay in the same order,
                    ' columns A to Q.
                    strName = "$Name,$Address,$ExciseRegistrationType as [Excise Registration Type],$ExciseManufacturerType as [Excise Manufacturer Types],$TaxUnitName as [Tax Unit Name],$_OpeningBalance as [Opening Balance],$_ClosingBalance as [Closing Balance],$_CreditTotals as [Credit Totals],$_DebitTotals as [Debit Totals],$_OpeningValue as [Opening Value],$_ClosingValue as [Closing Value],$_InwardValue as [InwardValue],$_OutwardValue as [Outward Value],$_ThisYearBalance as [This Year Balance],$_PrevYearBalance as [Previous Year Balance],$_ThisQuarterBalance as [This Quarter Balance],$_PrevQuarterBalance as [Previous Quarter Balance]"
                    strSQL = "ListofGodowns"
                    STartProgressBar()
                    Dim QT As Excel.QueryTable
                    Dim Rs As Object = Nothing

                    Try
                        ' ODBC DSNs are registered separately for 32-bit and 64-bit drivers, so
                        ' the pointer size (4 or 8 bytes) picks the DSN built for this process's
                        ' bitness.
                        If IntPtr.Size = 4 Then
                            Db = CreateObject("ADODB.Connection")
                            Db.Open("DSN=TallyODBC_9000;")
                        ElseIf IntPtr.Size = 8 Then
                            Db = CreateObject("ADODB.Connection")
                            Db.Open("DSN=TallyODBC64_9000;")
                        End If
                    Catch ex As Exception
                        ' The early Return skips the restoration at the end of the method, so the
                        ' screen and alert flags are reset here before the message is shown.
                        HttpReplace()
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return
                    End Try

                    Dim i As Integer = 1

                    Try
                        Rs = CreateObject("ADODB.Recordset")
                        ' CursorLocation 3 is adUseClient, and Open uses cursor type 1
                        ' (adOpenKeyset) and lock type 3 (adLockOptimistic). A client-side cursor
                        ' lets Excel read the rows through the recordset.
                        Rs.CursorLocation = 3
                        Rs.Open("Select " & strName & " from  " & strSQL & " ", Db, 1, 3)
                        Try
                            HttpReplace()
                        Catch ex As Exception

                        End Try

                    Catch ex As Exception
                        ' A failed query gets the same message as a failed connection. The
                        ' already-open connection is closed here because this path returns before
                        ' the later Db.Close.
                        HttpReplace()
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        If Db IsNot Nothing Then Db.Close()
                        MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return
                    End Try

                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                    GFName = "Godowns"
                    Try
                        ' When TCAAT_Rerun_Status is "Yes" the logging block is skipped; otherwise
                        ' the activity-log fields are filled and TCAAT_AddTo_Table(1) is called.
                        If TCAAT_Rerun_Status = "Yes" Then

                        Else
                            Try
                                GetCompanyName()
                            Catch ex As Exception

                            End Try

                            ALgReActualFuncName = "Godowns"
                            ALgReFirstFld = gReFirstFld
                            ALgReSecFld = gReSecFld

                            Try
                                ' These names are read before Sheets.Add, so they describe the
                                ' workbook and the sheet that was active when the import started.
                                ' Each read has its own Try, so having no active workbook leaves
                                ' that field unchanged.
                                ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                            Catch ex As Exception

                            End Try
                            Try
                                ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                            Catch ex As Exception

                            End Try
                            Try
                                ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                            Catch ex As Exception

                            End Try
                            TCAAT_AddTo_Table(1)
                        End If
                    Catch ex As Exception

                    End Try


                    ' Sheets.Add makes the new sheet active, and every later ActiveSheet and
                    ' Selection call depends on that.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "ListofGodowns"
                    Catch ex As Exception
                        ' Excel rejects a sheet name that is already taken, so a millisecond
                        ' suffix is tried instead, e.g. "ListofGodowns_437". This second attempt
                        ' is not guarded and goes to the outer catch if it fails too.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "ListofGodowns" & "_" & Now.Millisecond
                    End Try
                    Try
                        Delimiters()
                    Catch ex As Exception

                    End Try
                    ' Both the worksheet and the destination are looked up by the active sheet's
                    ' index, so the QueryTable lands at A1 of the sheet just added.
                    QT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                    cDs = New DataSet
                    CType(QT, Excel._QueryTable).Refresh()
                    ' The connection is closed only after Refresh, once the QueryTable has pulled
                    ' the rows from the recordset.
                    Db.Close()
                    Db = Nothing
                    Try

                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.Cells(1, 1).select()

                        ' Selects from A1 to the last contiguous filled cell on the right, which
                        ' is the header row the QueryTable wrote.
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

                        ' Removes the "$" prefixes from the header names; the fixed labels written
                        ' next then overwrite columns 1 to 17 anyway.
                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                        Globals.ThisAddIn.Application.Cells(1, 2).value = "Address"
                        Globals.ThisAddIn.Application.Cells(1, 3).value = "Excise Registration Type"
                        Globals.ThisAddIn.Application.Cells(1, 4).value = "Excise Manufacturer Types"
                        Globals.ThisAddIn.Application.Cells(1, 5).value = "Tax Unit Name"
                        Globals.ThisAddIn.Application.Cells(1, 6).value = "Opening Balance"
                        Globals.ThisAddIn.Application.Cells(1, 7).value = "Closing Balance"
                        Globals.ThisAddIn.Application.Cells(1, 8).value = "Credit Totals"
                        Globals.ThisAddIn.Application.Cells(1, 9).value = "Debit Totals"
                        Globals.ThisAddIn.Application.Cells(1, 10).value = "Opening Value"
                        Globals.ThisAddIn.Application.Cells(1, 11).value = "Closing Value"
                        ' This label adds a space that the query alias "InwardValue" does not
                        ' have.
                        Globals.ThisAddIn.Application.Cells(1, 12).value = "Inward Value"
                        Globals.ThisAddIn.Application.Cells(1, 13).value = "Outward Value"
                        Globals.ThisAddIn.Application.Cells(1, 14).value = "This Year Balance"
                        Globals.ThisAddIn.Application.Cells(1, 15).value = "Previous Year Balance"
                        Globals.ThisAddIn.Application.Cells(1, 16).value = "This Quarter Balance"
                        Globals.ThisAddIn.Application.Cells(1, 17).value = "Previous Quarter Balance"
                        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        ' Freezing panes with row 2 selected keeps row 1, the header, visible
                        ' while scrolling.
                        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                        Try
                            ' Columns F to Q hold the balance, total and value fields (Opening
                            ' Balance to Previous Quarter Balance), so they are right-aligned.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("F2:Q2").Select()
                            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                        Catch ex As Exception

                        End Try

                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("J:Q").EntireColumn.Select()
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception

                        End Try
                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            ' With A1 selected, AutoFilter covers the contiguous data block, which
                            ' adds filter drop-downs to the header row.
                            Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Catch ex As Exception

                        End Try

                        Try
                            HormoniseColName()
                            HormoniseWorksheetName()
                        Catch ex As Exception

                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                        Globals.ThisAddIn.Application.DisplayAlerts = True

                    Catch ex As Exception
                        ' A formatting failure still ends the progress bar and restores alerts.
                        ' The imported data stays on the sheet and no message is shown.
                        EndProgressBar()
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                    End Try

                    EndProgressBar()
                Catch ex As Exception
                    ' Catches failures from the sheet creation, the QueryTable and the refresh,
                    ' and shows the exception text. Control then falls through to the flag
                    ' restoration below.
                    EndProgressBar()
                    If Db IsNot Nothing Then Db.Close()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Else
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End If


        Catch ex As Exception

        End Try



    End Sub

End Class
