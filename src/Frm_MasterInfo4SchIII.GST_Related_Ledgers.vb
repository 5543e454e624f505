' Pulls each Tally ledger that has a party GSTIN through the Tally ODBC driver into a new Excel
' worksheet and reshapes it into a GST ledger report. GST_Related_Ledgers opens an ADO connection
' whose DSN matches the process bitness. It then opens a recordset with a Tally field list and
' hands that recordset to an Excel QueryTable, which fills the new sheet from A1. Headers are then
' rewritten, the five address fields are merged into one Address column, and formatting, a filter,
' a frozen header row and sorting are applied. Connection or query failures show a message and
' leave early, while later formatting failures are swallowed step by step so the sheet keeps
' whatever was built.
Imports System.Data.OleDb
Imports System.Net.Http
Imports System.Drawing.Imaging
Imports Microsoft.Win32.TaskScheduler
Imports Newtonsoft.Json
Imports Mixpanel
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Security.Cryptography
Imports WINCER_PF
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_MasterInfo4SchIII
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes shared form fields such as GFName, CurrentSheetName, cDs and the ActivityLog and ALg
    ''' fields, which other members of the class read.
    ''' </summary>
    Public Sub GST_Related_Ledgers()

        ' Two nested handlers swallow any exception that escapes the inner blocks, and the inner
        ' one also stops the progress bar, so a failure never reaches the caller.
        Try
            Try
                Dim FieldDetails As String = Nothing
                Dim strsql1 As String = Nothing     'Declare String
                Dim strsql2 As String = Nothing


                ' The 21 fields are aliased to report headings, and their order fixes columns A to
                ' U on the sheet. The hard-coded header cells and the column letters used below
                ' (D:H for addresses, S:T for balances) depend on this order.
                FieldDetails = "$Name as [Ledger Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_Address1 as [Address1], $_Address2 as [Address2], $_Address3 as [Address3], $_Address4 as [Address4], $_Address5 as [Address5], $LedStateName as [State], $CountryName as [Country], $GSTApplicable as [GST Applicable], $GSTRegistrationType as [GST Registration Type], $GSTType as [GST Type], $PartyGSTIN as [Party GSTIN], $GSTDutyHead as [GST Duty Head], $GSTTypeofSupply as [GST Type of Supply], $GSTNatureofSupply as [GST Nature of Supply], $GSTAppropriateTo as [GST Appropriate To],$OpeningBalance as [Opening Balance],$_ClosingBalance as [Closing Balance],$$Alias as [Alias] "
                strsql1 = "Ledger"
                ' The wait message is shown before the connection attempt, so every early exit
                ' below calls EndProgressBar before its message box.
                processThread.Show("Loading GST Related Ledgers Results...Please Wait")
                Dim QueryTab As Excel.QueryTable
                Dim conXL = Nothing
                Dim recXL = Nothing
                Dim pbar As Integer
                '---------------------------------------------------------------------'

                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and each bitness
                    ' opens its own DSN.
                    If IntPtr.Size = 4 Then

                        conXL = CreateObject("ADODB.Connection")
                        conXL.Open("DSN=TallyODBC_9000;")      '32-bit -> TallyODBC_9000; '64-bit -> TallyODBC64_9000;

                    ElseIf IntPtr.Size = 8 Then

                        conXL = CreateObject("ADODB.Connection")
                        conXL.Open("DSN=TallyODBC64_9000;")      '32-bit -> TallyODBC_9000; '64-bit -> TallyODBC64_9000;

                    End If
                Catch ex As Exception
                    ' A failed Open means Tally could not be reached, so screen updating is
                    ' restored before the message and the method returns without creating a sheet.
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True

                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                pbar = 1

                Try
                    recXL = CreateObject("ADODB.Recordset")
                    ' 3 is adUseClient, so the rows are fetched into a client-side cursor before
                    ' the QueryTable reads them.
                    recXL.CursorLocation = 3

                    ' Keeps only ledgers with a GSTIN, which makes this a party list rather than
                    ' the full ledger master.
                    strsql2 = "$PartyGSTIN Not NULL"
                    ' The last two arguments are adOpenKeyset (1) and adLockOptimistic (3).
                    recXL.Open("Select " & FieldDetails & " from  " & strsql1 & " where " & strsql2 & " ", conXL, 1, 3)

                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' The connection opened above is closed before leaving, because the query
                    ' failed after Open had succeeded.
                    conXL.Close()
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

                GFName = "GST Related Ledgers"
                Try
                    ' On a rerun the activity-log entry is skipped. Otherwise the workbook, sheet
                    ' and path are captured before the new sheet is added, so they describe the
                    ' sheet that was active when the report started.
                    If TCAAT_Rerun_Status = "Yes" Then
                    Else

                        Try
                            GetCompanyName()
                        Catch ex As Exception

                        End Try
                        ALgReActualFuncName = "GST Related Ledgers"
                        ALgReFirstFld = gReFirstFld
                        ALgReSecFld = gReSecFld
                        Try
                            ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                        Catch ex As Exception

                        End Try
                        Try
                            ActivityLogWrkShtName = CStr(Globals.ThisAddIn.Application.ActiveSheet.Name)
                        Catch ex As Exception

                        End Try
                        Try
                            ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        Catch ex As Exception

                        End Try

                        ' Records the run using the GFName, ALg and ActivityLog fields set just
                        ' above.
                        TCAAT_AddTo_Table(1)

                    End If
                Catch ex As Exception

                End Try

                '-------Adding Tally column header name into worksheet-----'
                Try
                    ' Sheets.Add makes the new sheet active, and every later ActiveSheet, Cells
                    ' and Selection call acts on it.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "GST_Related_Ledgers"
                        CurrentSheetName = CStr(Globals.ThisAddIn.Application.ActiveSheet.Name) ' For Checking Whether Sheet Name is unique or Not.
                    Catch ex As Exception
                        ' If the name is already taken, the current second is added as a suffix,
                        ' for example GST_Related_Ledgers_37, counting on while that name is taken.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("GST_Related_Ledgers" & "_" & Now.Second)
                        CurrentSheetName = CStr(Globals.ThisAddIn.Application.ActiveSheet.Name) ' For Checking Whether Sheet Name is unique or Not.
                    End Try
                    ' For checking whether the special character is used or not in new Sheet name.
                    Try
                        Delimiters()
                    Catch ex As Exception

                    End Try

                    ' The QueryTable takes the open recordset as its source and is anchored at A1
                    ' of the newly added sheet.
                    QueryTab = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(recXL, Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                    cDs = New DataSet

                    ' Refresh writes the recordset onto the sheet. Only after that has succeeded
                    ' is the connection closed.
                    QueryTab.Refresh()
                    conXL.Close()
                    conXL = Nothing   'Release memory space
                Catch
                    Try
                        ' Both ADO objects are closed on failure, each in its own guard so one
                        ' failing close does not skip the other.
                        recXL.Close()
                    Catch
                    End Try
                    Try
                        If conXL IsNot Nothing Then conXL.Close()
                    Catch
                    End Try
                    ' Rethrowing skips all formatting and lands in the outer handler, which ends
                    ' the progress bar and turns alerts back on.
                    Throw
                End Try
                Try
                    ' Alerts stay off so that the replace, insert and delete steps below run
                    ' without Excel prompts.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection,
                                                        Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    ' Strips any "$" left in the header cells from A1 to the last filled header.
                    ' The fixed headings are written straight afterwards.
                    Globals.ThisAddIn.Application.Selection.Replace(
                    What:="$",
                    Replacement:="",
                    LookAt:=Excel.XlLookAt.xlPart,
                    SearchOrder:=Excel.XlSearchOrder.xlByRows,
                    MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Ledger Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Address1"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "Address2"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "Address3"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "Address4"
                    Globals.ThisAddIn.Application.Cells(1, 8).value = "Address5"
                    Globals.ThisAddIn.Application.Cells(1, 9).value = "State"
                    Globals.ThisAddIn.Application.Cells(1, 10).value = "Country"
                    Globals.ThisAddIn.Application.Cells(1, 11).value = "GST Applicable"
                    Globals.ThisAddIn.Application.Cells(1, 12).value = "GST Registration Type"
                    Globals.ThisAddIn.Application.Cells(1, 13).value = "GST Type"
                    Globals.ThisAddIn.Application.Cells(1, 14).value = "Party GSTIN"
                    Globals.ThisAddIn.Application.Cells(1, 15).value = "GST Duty Head"
                    Globals.ThisAddIn.Application.Cells(1, 16).value = "GST Type of Supply"
                    Globals.ThisAddIn.Application.Cells(1, 17).value = "GST Nature of Supply"
                    Globals.ThisAddIn.Application.Cells(1, 18).value = "GST Appropriate To"
                    Globals.ThisAddIn.Application.Cells(1, 19).value = "Opening Balance"
                    Globals.ThisAddIn.Application.Cells(1, 20).value = "Closing Balance"
                    Globals.ThisAddIn.Application.Cells(1, 21).value = "Alias"

                    ' Once formatting is done, columns are autofitted to the written headings and
                    ' data.
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop

                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before FreezePanes freezes everything above it, so the
                    ' header row stays visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow
                        .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                        .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                        .font.bold = True
                    End With

                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    'paint Header
                    Try
                        ' Columns A to R hold text and are left-aligned. S and T are Opening and
                        ' Closing Balance, so they are right-aligned and given the Comma number
                        ' style.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2:R2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.Range("S2:T2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("S:T").EntireColumn.Select()
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception

                        End Try

                        Try
                            ' AutoFilter on A1 applies to the contiguous block around it, which is
                            ' the header row plus the data.
                            CType(Globals.ThisAddIn.Application, Excel.Application).Range("A1").Select
                            Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Catch ex As Exception

                        End Try
                        Try
                            ' Both calls run after the headers are final, and one failing also
                            ' skips the other because they share a handler.
                            HormoniseColName()
                            HormoniseWorksheetName()
                        Catch ex As Exception

                        End Try
                        Dim lRow As Integer = 0
                        ' Data starts in row 1, so the used-range row count equals the last row.
                        ' For example, 50 ledgers give lRow = 51.
                        lRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                        Try
                            ' Row 2 empty in A to C means the query returned no ledgers, and then
                            ' the address merge is skipped.
                            If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing) Then

                            Else
                                Globals.ThisAddIn.Application.DisplayAlerts = False
                                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection,
                                                                Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).select
                                Globals.ThisAddIn.Application.Columns("I:I").select

                                Globals.ThisAddIn.Application.Selection.insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

                                CType(Globals.ThisAddIn.Application, Excel.Application).Range("I1").Select()
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Address"
                                CType(Globals.ThisAddIn.Application, Excel.Application).Range("I2").Select()
                                ' RC[-5] to RC[-1] point to D to H, so I2 joins the non-empty
                                ' ones of Address1 to Address5 with commas. For example, "12 Main
                                ' St", "Block B" and three empty fields give "12 Main St,Block B".
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=REPLACE(IF(RC[-5]="""","""","",""&RC[-5])&IF(RC[-4]="""","""","",""&RC[-4])&IF(RC[-3]="""","""","",""&RC[-3])&IF(RC[-2]="""","""","",""&RC[-2])&IF(RC[-1]="""","""","",""&RC[-1]),1,1,"""")"

                                CType(Globals.ThisAddIn.Application, Excel.Application).Range("I2").Select()
                                ' With a single data row (lRow = 2), I2 already holds the only
                                ' formula and there is nothing to fill.
                                If lRow > 2 Then Globals.ThisAddIn.Application.Selection.AutoFill(CType(Globals.ThisAddIn.Application, Excel.Application).Range("I2:I" & lRow & ""))

                                ' The formulas are turned into plain values here. Deleting D:H
                                ' below would otherwise leave them pointing at removed cells.
                                CType(Globals.ThisAddIn.Application, Excel.Application).Range("I2:I" & lRow & "").Select()
                                Globals.ThisAddIn.Application.Selection.Copy
                                CType(Globals.ThisAddIn.Application, Excel.Application).Range("I2").Select()
                                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                                Globals.ThisAddIn.Application.Application.CutCopyMode = False
                                CType(Globals.ThisAddIn.Application, Excel.Application).Range("I2").Select()


                                Globals.ThisAddIn.Application.Columns("D:H").Select()
                                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)


                                CType(Globals.ThisAddIn.Application, Excel.Application).Range("D1").select()
                                Globals.ThisAddIn.Application.Columns("D:D").select
                                ' A fixed width of 60 with text wrapping keeps long merged
                                ' addresses readable. It is set before the final autofit.
                                Globals.ThisAddIn.Application.Selection.ColumnWidth = 60.0
                                Globals.ThisAddIn.Application.Columns("D:D").Select()
                                With Globals.ThisAddIn.Application.Selection
                                    .HorizontalAlignment = Excel.Constants.xlLeft
                                    .WrapText = True
                                    .Orientation = 0
                                    .AddIndent = False
                                    .IndentLevel = 0
                                    .ShrinkToFit = False
                                    .ReadingOrder = Excel.Constants.xlContext
                                    .MergeCells = False
                                End With


                                CType(Globals.ThisAddIn.Application, Excel.Application).Range("A2").select()
                                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                            End If
                        Catch ex As Exception

                        End Try
                        Try
                            ' After the merge, A to E of row 2 hold Ledger Name, Parent, Primary
                            ' Group, Address and State. When all are empty, the whole grid
                            ' (A1:XFD1048576) is cleared and only "No Records Found" remains.
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then

                                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                                Globals.ThisAddIn.Application.Selection.ClearContents()

                                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"

                                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit() ' Data Autofit columns

                            End If
                        Catch ex As Exception

                        End Try
                        Try
                            ' Sorting runs last, after the column layout is final.
                            Sorting_Data()
                        Catch ex As Exception
                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Catch Run_ex As Exception
                    End Try
                    '--------------------------------------------------------------'
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                Catch ex As Exception
                    ' Reached through the rethrow after a failed sheet creation or refresh: the
                    ' progress bar is stopped and Excel alerts are turned back on.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True


                End Try

                ' Runs after both the success path and a handled failure, but not after the early
                ' Exit Sub returns.
                Globals.ThisAddIn.Application.ScreenUpdating = False
            Catch ErrPn_ex As Exception
                EndProgressBar()

            End Try
        Catch ex As Exception

        End Try


    End Sub

End Class
