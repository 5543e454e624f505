''' <summary>
''' Pulls ledgers with a non-zero (or, optionally, positive) opening or closing balance from an ODBC
''' data source through ADO, loads them into a new Excel worksheet with a query table, and reshapes
''' them into a trial balance with debit and credit pairs for opening, movement and closing.
''' cmdOK_Click builds the select list from the checkboxes, stores it in the shared gReSecFld, and
''' writes one activity log entry before the sheet is made and another after it is formatted.
''' Closing_Ledger_Balances repeats the extraction and formatting from whatever gReSecFld holds, so
''' that value must be set before it is called. Both methods switch off Excel screen updating and
''' alerts for the run and index sheet columns by number, so the order of fields in the select list
''' fixes every later column position.
''' </summary>
Public Class Frm_TallyTrialBalance
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Call TCAAT_SetDoCmdRunEventToYes()

        ' Both flags stay off through the whole extraction; they are switched back on only by the
        ' final lines of this method, the error handlers or cmdCancel_Click.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' The first five boxes are checked and disabled in the designer, so this test can only
        ' stop the run if that changes.
        If Chk_LedgerName.Checked = False And Chk_Parent.Checked = False And Chk_PrimaryGroup.Checked = False And Chk_OpeningBalance.Checked = False And Chk_PrevYearBalance.Checked = False And Chk_ClosingBalance.Checked = False And Chk_ThisYearBalance.Checked = False Then
            MessageBox.Show("Please select the fields to show.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim gInCStr As String = Nothing

        If Chk_StockInTrade.Checked Then
            ' Only empty text is rejected. The amount is not parsed, so it goes to the cells and
            ' the log as typed.
            If Txt_StockInTrade.Text.ToString() <> Nothing Or Len(Txt_StockInTrade.Text.Trim) <> 0 Then
                gInCStr = Txt_StockInTrade.Text.ToString()
            Else
                MessageBox.Show("Please enter the Stock-In-Trade Amount.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        End If

        ' gstr starts as Nothing, and VB string concatenation treats Nothing as an empty string,
        ' so the first += gives just the first field. The order of the blocks below fixes the
        ' column order on the sheet, which later code reads by column number.
        Dim gstr As String = Nothing

        If Chk_LedgerName.Checked Then
            gstr += " $Name as [Ledger Name],"
        End If

        If Chk_Parent.Checked Then
            gstr += " $Parent as [Parent Name],"
        End If

        If Chk_PrimaryGroup.Checked Then
            gstr += " $_PrimaryGroup as [Primary Group],"
        End If

        If Chk_OpeningBalance.Checked Then
            ' The two quoted blanks add placeholder columns right after the raw opening balance.
            ' With the three name fields before them they land in columns 5 and 6, which the loop
            ' below fills with debit and credit.
            gstr += " $OpeningBalance,' ' as Opening_Debit,' ' as Opening_Credit,"
        End If

        If Chk_ClosingBalance.Checked Then
            ' Same pattern for the closing side: the raw closing balance lands in column 7 and its
            ' placeholders in columns 8 and 9.
            gstr += " $_ClosingBalance,' ' as Closing_Debit, ' ' as Closing_Credit,"
        End If

        If Chk_PrevYearBalance.Checked Then
            ' The year columns come after column 9, so choosing or dropping them never moves the
            ' balance columns the loop reads.
            gstr += " $_PrevYearBalance as [PrevYearBalance],"
        End If

        If Chk_ThisYearBalance.Checked Then
            gstr += " $_ThisYearBalance as [ThisYearBalance],"
        End If

        ' The check above guarantees at least one field, so gstr is not Nothing here. This drops
        ' the trailing comma of the last field.
        gstr = gstr.TrimEnd(","c)

        Try
            ' gReSecFld is shared state. It holds this list for the first activity log entry and
            ' is replaced by a quote-doubled copy before the second entry.
            gReSecFld = gstr
        Catch ex As Exception

        End Try

        Dim connection As Object = Nothing

        Try

            ' From here on, every exit path calls EndProgressBar, so the bar started here is
            ' closed whether the run succeeds or fails.
            StartProgressBar()

            Dim qt As Microsoft.Office.Interop.Excel.QueryTable

            Dim recordSet As Object = Nothing
            Dim row As Integer

            Try
                ' IntPtr.Size is 4 in a 32-bit Excel process and 8 in a 64-bit one. The DSN must
                ' match that bitness because ODBC data sources are registered per bitness.
                If IntPtr.Size = 4 Then
                    connection = CreateObject("ADODB.Connection")
                    connection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    connection = CreateObject("ADODB.Connection")
                    connection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A failed Open lands here. No recordset exists yet, so only the progress bar is
                ' ended before returning with the form still open.
                EndProgressBar()
                MessageBox.Show("Tally is not Connected.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            row = 1

            Try
                recordSet = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, and the 1 and 3 passed to Open are adOpenKeyset and
                ' adLockOptimistic.
                recordSet.CursorLocation = 3

                If Chk_ClsBalGrZero.Checked Then
                    ' With OB/CB > 0 checked, only ledgers whose opening or closing balance is
                    ' positive are fetched, so a ledger negative on both sides is left out.
                    ' Otherwise any ledger with a non-zero opening or closing balance comes
                    ' through.
                    recordSet.Open("Select " & gstr & " from  Ledger Where $OpeningBalance > 0 OR $_ClosingBalance > 0" & " ORDER BY $_PrimaryGroup", connection, 1, 3)
                Else

                    ' Both queries sort by primary group, so ledgers of one group end up next to
                    ' each other on the sheet.
                    recordSet.Open("Select " & gstr & " from  Ledger Where $OpeningBalance <> 0 OR $_ClosingBalance <> 0" & " ORDER BY $_PrimaryGroup", connection, 1, 3)

                End If

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' The connection opened but the query failed, so the connection is closed before
                ' the message. The message treats any query failure as no company being open.
                connection.Close()
                connection = Nothing
                HttpReplace()
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try


            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' GFName and the ALg and ActivityLog values set next are global state, filled in
            ' before TCAAT_AddTo_Table(1) runs.
            GFName = "Closing Ledger Balances"

            Try
                GetCompanyName()
            Catch ex As Exception

            End Try

            ' ALgReSecFld takes the select list exactly as gstr built it, before any quote
            ' doubling.
            ALgReActualFuncName = GFName
            ALgReFirstFld = gReFirstFld
            ALgReSecFld = gReSecFld

            Try
                ' Each of these reads has its own Try. With no active workbook the remaining steps
                ' still run, and the field keeps whatever value it held before.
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

            ALgReintFld = "Closing Ledger Balances"

            ' This first log entry is written before the new sheet is added, so it records the
            ' sheet that was active at the start. The entry at the end of this method records the
            ' sheet active after the run.
            TCAAT_AddTo_Table(1)

            ' Sheets.Add inserts a sheet and makes it active, so every ActiveSheet reference from
            ' here on points at the new sheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                ' A second run clashes with an existing TrialBalance sheet. The fallback appends
                ' the current millisecond (0 to 999). A clash on that name too is not caught here
                ' and ends the run through the outer handler.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "TrialBalance"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "TrialBalance" & "_" & Now.Millisecond.ToString
            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try

            ' The query table is bound to the open recordset with its output anchored at A1. The
            ' empty With block does nothing beyond creating it.
            With Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=recordSet, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            End With

            ' The sheet was just added, so QueryTables(1) is the table created above.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables(1)

            cDs = New DataSet
            ' Refresh writes the field names into row 1 and one ledger per row from row 2 onward,
            ' in the order the query returned them.
            qt.Refresh()

            ' Close only after Refresh, which is when the query table copies the recordset rows
            ' into the sheet.
            connection.Close()
            connection = Nothing


            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Starting at A1 lets End(xlToRight) find the right edge of the header row.
                Globals.ThisAddIn.Application.Cells(1, 1).select

                Dim z As String
                z = Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight).Address

                ' End(xlToRight) stops at the first blank header, so the replace only reaches
                ' headers up to that point.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()

                ' Headers of the unaliased fields keep the "$" of their names in the select list.
                ' Only row 1 is selected, so data cells are left as they are.
                Globals.ThisAddIn.Application.Selection.Replace("$", "", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart,
                        SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows,
                        MatchCase:=False, SearchFormat:=False,
                        ReplaceFormat:=False)

                ' UsedRange counts the header, so 40 ledgers give sheetLastRow 41. sheetLastCol is
                ' 9 with no year columns, 10 with one and 11 with both.
                Dim sheetLastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.rows.count
                Dim sheetLastCol As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedRange.columns.count

                ' The two movement headers go just past the data, for example columns 10 and 11
                ' when sheetLastCol is 9.
                Globals.ThisAddIn.Application.Cells(1, sheetLastCol + 1).value = "Trans_Dr"

                Globals.ThisAddIn.Application.Cells(1, sheetLastCol + 2).value = "Trans_Cr"


                Dim count As Integer

                ' Rows start at 2 to skip the header. With no ledgers returned, UsedRange has one
                ' row and the loop never runs. Columns 4 and 7 hold the raw OpeningBalance and
                ' ClosingBalance. That stays true because the five fields that come before the
                ' optional year columns are checked and disabled in the designer.
                For count = 2 To sheetLastRow

                    Try
                        ' A positive balance goes to the credit column. Anything else, zero
                        ' included, goes to debit as its absolute value. Example: opening 500
                        ' gives Opening_Debit 0 and Opening_Credit 500. A cell that cannot be
                        ' compared with zero throws and leaves that pair unfilled, and the loop
                        ' moves on to the next step.
                        If Globals.ThisAddIn.Application.Cells(count, 4).value > 0 Then

                            Globals.ThisAddIn.Application.Cells(count, 6).value = Globals.ThisAddIn.Application.Cells(count, 4).value
                            Globals.ThisAddIn.Application.Cells(count, 5).value = 0

                        Else

                            Globals.ThisAddIn.Application.Cells(count, 6).value = 0
                            ' Math.Abs turns a negative opening balance into a positive debit, so
                            ' -750 gives Opening_Debit 750 and Opening_Credit 0.
                            Globals.ThisAddIn.Application.Cells(count, 5).value = Math.Abs(Globals.ThisAddIn.Application.Cells(count, 4).value)
                        End If

                    Catch ex As Exception

                    End Try

                    Try
                        ' The closing pair follows the same rule on the raw closing balance in
                        ' column 7. Closing -200 gives Closing_Debit 200 and Closing_Credit 0.
                        If Globals.ThisAddIn.Application.Cells(count, 7).value > 0 Then

                            Globals.ThisAddIn.Application.Cells(count, 9).value = Globals.ThisAddIn.Application.Cells(count, 7).value
                            Globals.ThisAddIn.Application.Cells(count, 8).value = 0

                        Else

                            Globals.ThisAddIn.Application.Cells(count, 9).value = 0
                            Globals.ThisAddIn.Application.Cells(count, 8).value = Math.Abs(Globals.ThisAddIn.Application.Cells(count, 7).value)
                        End If

                    Catch ex As Exception

                    End Try

                    Try

                        ' Movement is closing minus opening on each side. Example: opening 500 and
                        ' closing -200 give Closing_Debit 200, so Trans_Dr = 200 - 0 = 200 and
                        ' Trans_Cr = 0 - 500 = -500.
                        Globals.ThisAddIn.Application.Cells(count, sheetLastCol + 2).value = Globals.ThisAddIn.Application.Cells(count, 9).value - Globals.ThisAddIn.Application.Cells(count, 6).value
                        Globals.ThisAddIn.Application.Cells(count, sheetLastCol + 1).value = Globals.ThisAddIn.Application.Cells(count, 8).value - Globals.ThisAddIn.Application.Cells(count, 5).value

                    Catch ex As Exception

                    End Try

                Next

                ' Column 7 is removed before column 4. Deleting column 4 first would shift the raw
                ' closing balance into column 6, and the second delete would then remove
                ' Opening_Credit instead. With sheetLastCol 9 the result is D Opening_Debit, E
                ' Opening_Credit, F Closing_Debit, G Closing_Credit, H Trans_Dr and I Trans_Cr.
                ' Whatever year columns are present, Trans_Dr and Trans_Cr now sit at sheetLastCol
                ' - 1 and sheetLastCol, because two columns to their left were removed.
                Globals.ThisAddIn.Application.Cells(1, 7).entirecolumn.delete()
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.delete()

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' Data is aligned top-left first. Row 1 is then centred and bolded, and the second
                ' autofit sizes the columns for the bold headers.
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Freeze the first Row
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                If Chk_RemoveProfitLossAccount.Checked = True Then

                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    ' Selecting column A limits Find to ledger names. The search starts after the
                    ' active cell, which is A1 from the select above, and wraps round.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                    ' Only the first cell in column A containing this text, in any case, is
                    ' deleted. A longer ledger name that contains it matches too.
                    Dim plCell As Object = Globals.ThisAddIn.Application.Selection.Find(What:="Profit & Loss A/c", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas,
                        LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext,
                        MatchCase:=False, SearchFormat:=False)

                    ' Find returns Nothing when no cell matches, and the sheet is then left as it
                    ' is.
                    If plCell IsNot Nothing Then
                        plCell.Select()

                        ' Address comes back absolute, e.g. "$A$12", and stripping the dollars gives
                        ' "A12" for the same cell.
                        Dim NameInARange As String = Globals.ThisAddIn.Application.Selection.Address
                        NameInARange = NameInARange.Replace("$", "")
                        Globals.ThisAddIn.Application.ActiveSheet.Range(NameInARange).Select()
                        ' EntireRow.Delete shifts the rows below up, so no blank row is left in
                        ' the trial balance.
                        Globals.ThisAddIn.Application.Selection.EntireRow.Delete
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

                End If

                If Chk_StockInTrade.Checked Then

                    ' The label goes one row below the last used row. With a header and 40
                    ' ledgers, UsedRange has 41 rows, so the label lands in row 42, and the writes
                    ' that follow see 42 rows and fill that same row.
                    Globals.ThisAddIn.Application.Cells(Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1, 1).value = "Stock In Trade"

                    ' Before the column moves, column 4 is Opening_Debit and column 6 is
                    ' Closing_Debit, while sheetLastCol - 1 and sheetLastCol are Trans_Dr and
                    ' Trans_Cr. The typed amount goes into all four.
                    Globals.ThisAddIn.Application.Cells(Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count, 4).value = Txt_StockInTrade.Text.ToString()

                    Globals.ThisAddIn.Application.Cells(Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count, 6).value = Txt_StockInTrade.Text.ToString()

                    Globals.ThisAddIn.Application.Cells(Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count, sheetLastCol - 1).value = Txt_StockInTrade.Text.ToString()

                    Globals.ThisAddIn.Application.Cells(Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count, sheetLastCol).value = Txt_StockInTrade.Text.ToString()

                End If

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("D2:I2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try

                Try
                    ' D:K reaches the last amount column when both year columns are present, which
                    ' is sheetLastCol 11.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:K").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' AutoFilter on A1 applies to the contiguous block around it and puts filter
                    ' buttons on the header row.
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                Catch ex As Exception

                End Try

                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                ' Trans_Dr at sheetLastCol - 1 is cut and inserted before F, which shifts
                ' Closing_Debit and Closing_Credit one column right. Trans_Cr stays at
                ' sheetLastCol because the move happens entirely to its left.
                Globals.ThisAddIn.Application.ActiveSheet.Columns(sheetLastCol - 1).Select()
                Globals.ThisAddIn.Application.Selection.Cut

                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Select()
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight)
                Globals.ThisAddIn.Application.CutCopyMode = False

                Globals.ThisAddIn.Application.ActiveSheet.Columns(sheetLastCol).Select()
                Globals.ThisAddIn.Application.Selection.Cut

                Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select()
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight)
                Globals.ThisAddIn.Application.CutCopyMode = False

                FreezeHeaderRow()

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True

            Catch ex As Exception


                ' A formatting failure is swallowed here and the sheet is left as far as it got.
                ' The run still goes on to the second log entry and closes the form.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True

            End Try

            EndProgressBar()

        Catch ex As Exception

            ' Reached when a step outside the formatting block fails, such as a second sheet name
            ' clash or a failed Refresh. The connection may still be open then, so it is closed,
            ' and any error from Close is ignored. No second log entry is written and the form
            ' stays open.
            EndProgressBar()

            Try
                If connection IsNot Nothing Then connection.Close()
            Catch closeEx As Exception

            End Try
            connection = Nothing

            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Closing Ledger Balances could not be completed. " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub

        End Try

        Try
            ' The select list is rebuilt from the same checkboxes, so it matches gstr field for
            ' field until the quotes are doubled below.
            Dim GlobalstrTabCtrl As String = Nothing

            If Chk_LedgerName.Checked = True Then
                GlobalstrTabCtrl += " $Name as [Ledger Name],"
            End If

            If Chk_Parent.Checked = True Then
                GlobalstrTabCtrl += " $Parent as [Parent Name],"
            End If

            If Chk_PrimaryGroup.Checked = True Then
                GlobalstrTabCtrl += " $_PrimaryGroup as [Primary Group],"
            End If

            If Chk_OpeningBalance.Checked = True Then
                GlobalstrTabCtrl += " $OpeningBalance,' ' as Opening_Debit,' ' as Opening_Credit,"
            End If

            If Chk_ClosingBalance.Checked = True Then
                GlobalstrTabCtrl += " $_ClosingBalance,' ' as Closing_Debit, ' ' as Closing_Credit,"
            End If

            If Chk_PrevYearBalance.Checked = True Then
                GlobalstrTabCtrl += " $_PrevYearBalance as [PrevYearBalance],"
            End If

            If Chk_ThisYearBalance.Checked = True Then
                GlobalstrTabCtrl += " $_ThisYearBalance as [ThisYearBalance],"
            End If

            GlobalstrTabCtrl = GlobalstrTabCtrl.TrimEnd(","c)

            Try
                ' gReSecFld is overwritten with this quote-doubled form, and
                ' Closing_Ledger_Balances reads gReSecFld as its select list. gstr, already used
                ' in the query above, is unchanged.
                GlobalstrTabCtrl = GlobalstrTabCtrl.Replace("'", "''")
            Catch ex As Exception

            End Try


            Try
                gReSecFld = GlobalstrTabCtrl
            Catch ex As Exception

            End Try

            ' gPeriodType and gIncrVal carry the post-processing options into ALgRePeriodType and
            ' ALgReIncrVal for the second log entry.
            Dim gPeriodType As String = Nothing
            Dim gIncrVal As String = Nothing

            ' gPeriodType lists the chosen options, e.g. "Profit_Loss_Remove,Stock_In_Trade" when
            ' both are checked.
            If Chk_RemoveProfitLossAccount.Checked Then gPeriodType += "Profit_Loss_Remove,"

            If Chk_StockInTrade.Checked Then
                gPeriodType += "Stock_In_Trade,"
                ' The amount is logged exactly as typed, the same text that was written to the
                ' sheet.
                gIncrVal = Txt_StockInTrade.Text.ToString()
            End If

            Try
                ' With neither option checked, gPeriodType is still Nothing and TrimEnd throws, so
                ' the catch leaves it Nothing for the log.
                gPeriodType = gPeriodType.TrimEnd(","c)
            Catch ex As Exception

            End Try

            EmptyAuditLogVariables()

            ' GetCompanyName is not in its own Try here. If it throws, the outer handler skips
            ' this log entry, and the form is still closed below.
            GetCompanyName()
            GFName = "Closing Ledger Balances"
            ALgReFirstFld = gReFirstFld
            ALgReSecFld = gReSecFld
            ALgRePeriodType = gPeriodType
            ALgReIncrVal = gIncrVal

            Try
                ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
            Catch ex As Exception

            End Try

            Try
                ' The active sheet is now the new TrialBalance sheet unless the formatting changed
                ' it, so this entry names the output sheet.
                ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception

            End Try

            Try
                ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Catch ex As Exception

            End Try

            ALgReintFld = "Closing Ledger Balances"

            TCAAT_AddTo_Table(1)

        Catch ex As Exception

        End Try

        ' The form is closed only by a run that reaches this point. Every Exit Sub above leaves it
        ' open so the user can try again.
        Me.Close()
        Me.Dispose()

        ' These lines touch only the Excel application object, so they still run correctly after
        ' Dispose.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub

    ''' <summary>
    ''' Restores the Excel flags, which an early return from cmdOK_Click leaves switched off.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Try
            ' Exceptions from ShowHelp are swallowed so the dialog stays open.
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "ClosingLedgerBalances.html")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reruns the extraction using the select list in gReSecFld and this form's checkbox states.
    ''' Unlike cmdOK_Click, it always uses the non-zero filter whatever Chk_ClsBalGrZero says. It
    ''' also writes no activity log and adds neither the AutoFilter nor FreezeHeaderRow. The cell
    ''' positions below assume gReSecFld starts with the same five fixed fields.
    ''' </summary>
    Public Sub Closing_Ledger_Balances()

        ' No field check is made here. The select list comes from gReSecFld, so it must have been
        ' filled by cmdOK_Click or other code before this call.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Dim gInCStr As String = Nothing
        Dim gstr As String = Nothing

        Try

            ' An empty gReSecFld leaves no column list, so the open fails and the user is told
            ' Tally is not opened.
            gstr = gReSecFld

        Catch ex As Exception

        End Try

        If Chk_StockInTrade.Checked Then
            ' Text made only of spaces passes this test. VB compares it with Nothing as with an
            ' empty string, and the spaces make it differ. The text is then written to the sheet
            ' unchanged.
            If Txt_StockInTrade.Text.ToString() <> Nothing Or Len(Txt_StockInTrade.Text.Trim) <> 0 Then
                gInCStr = Txt_StockInTrade.Text.ToString()
            Else
                MessageBox.Show("Please enter the Stock-In-Trade Amount.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        End If


        Dim connection As Object = Nothing

        Try

            ' As in cmdOK_Click, every exit after this point ends the progress bar.
            StartProgressBar()

            Dim qt As Microsoft.Office.Interop.Excel.QueryTable

            Dim recordSet As Object = Nothing
            Dim row As Integer

            Try
                ' The DSN is chosen by process bitness in the same way as in cmdOK_Click.
                If IntPtr.Size = 4 Then
                    connection = CreateObject("ADODB.Connection")
                    connection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    connection = CreateObject("ADODB.Connection")
                    connection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Tally is not Connected.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            row = 1

            Try
                recordSet = CreateObject("ADODB.Recordset")
                recordSet.CursorLocation = 3

                recordSet.Open("Select " & gstr & " from  Ledger Where $OpeningBalance <> 0 OR $_ClosingBalance <> 0" & " ORDER BY $_PrimaryGroup", connection, 1, 3)

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                connection.Close()
                connection = Nothing
                HttpReplace()
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try


            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            GFName = "Closing Ledger Balances"

            ' The added sheet becomes active and receives all the output of this run.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "TrialBalance"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "TrialBalance" & "_" & Now.Millisecond.ToString
            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try

            With Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=recordSet, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            End With

            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables(1)

            cDs = New DataSet
            ' Refresh fills the sheet from the recordset, after which the connection is no longer
            ' needed and is closed.
            qt.Refresh()

            connection.Close()
            connection = Nothing


            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select

                Dim z As String
                z = Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight).Address

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()

                Globals.ThisAddIn.Application.Selection.Replace("$", "", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart,
                        SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows,
                        MatchCase:=False, SearchFormat:=False,
                        ReplaceFormat:=False)

                ' The header row is counted, so data rows run from 2 to sheetLastRow.
                Dim sheetLastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.rows.count
                Dim sheetLastCol As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedRange.columns.count

                Globals.ThisAddIn.Application.Cells(1, sheetLastCol + 1).value = "Trans_Dr"

                Globals.ThisAddIn.Application.Cells(1, sheetLastCol + 2).value = "Trans_Cr"


                Dim count As Integer

                ' Same split as in cmdOK_Click: a positive balance is credit, anything else is
                ' debit as an absolute value.
                For count = 2 To sheetLastRow

                    Try
                        If Globals.ThisAddIn.Application.Cells(count, 4).value > 0 Then

                            Globals.ThisAddIn.Application.Cells(count, 6).value = Globals.ThisAddIn.Application.Cells(count, 4).value
                            Globals.ThisAddIn.Application.Cells(count, 5).value = 0

                        Else

                            Globals.ThisAddIn.Application.Cells(count, 6).value = 0
                            Globals.ThisAddIn.Application.Cells(count, 5).value = Math.Abs(Globals.ThisAddIn.Application.Cells(count, 4).value)
                        End If

                    Catch ex As Exception

                    End Try

                    Try
                        If Globals.ThisAddIn.Application.Cells(count, 7).value > 0 Then

                            Globals.ThisAddIn.Application.Cells(count, 9).value = Globals.ThisAddIn.Application.Cells(count, 7).value
                            Globals.ThisAddIn.Application.Cells(count, 8).value = 0

                        Else

                            Globals.ThisAddIn.Application.Cells(count, 9).value = 0
                            Globals.ThisAddIn.Application.Cells(count, 8).value = Math.Abs(Globals.ThisAddIn.Application.Cells(count, 7).value)
                        End If

                    Catch ex As Exception

                    End Try

                    Try

                        ' Example: opening -300 and closing -1000 give Opening_Debit 300 and
                        ' Closing_Debit 1000 with both credits 0. Trans_Dr is then 1000 - 300 =
                        ' 700 and Trans_Cr is 0 - 0 = 0.
                        Globals.ThisAddIn.Application.Cells(count, sheetLastCol + 2).value = Globals.ThisAddIn.Application.Cells(count, 9).value - Globals.ThisAddIn.Application.Cells(count, 6).value
                        Globals.ThisAddIn.Application.Cells(count, sheetLastCol + 1).value = Globals.ThisAddIn.Application.Cells(count, 8).value - Globals.ThisAddIn.Application.Cells(count, 5).value

                    Catch ex As Exception

                    End Try

                Next

                ' Column 7 must go before column 4 for the same reason as in cmdOK_Click.
                Globals.ThisAddIn.Application.Cells(1, 7).entirecolumn.delete()
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.delete()

                ' The formatting matches cmdOK_Click: tab colour, top-left data, a frozen first
                ' row and a bold, centred header.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Freeze the first Row
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit


                If Chk_RemoveProfitLossAccount.Checked Then

                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    ' Only column A is searched, so a match in a parent or primary group name
                    ' never removes a row.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                    Dim plCell As Object = Globals.ThisAddIn.Application.Selection.Find(What:="Profit & Loss A/c", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas,
                        LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext,
                        MatchCase:=False, SearchFormat:=False)

                    If plCell IsNot Nothing Then
                        plCell.Select()

                        Dim NameInARange As String = Globals.ThisAddIn.Application.Selection.Address
                        NameInARange = NameInARange.Replace("$", "")
                        Globals.ThisAddIn.Application.ActiveSheet.Range(NameInARange).Select()
                        Globals.ThisAddIn.Application.Selection.EntireRow.Delete
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

                End If

                If Chk_StockInTrade.Checked Then

                    ' The +1 is only on the first write; later lines reuse the grown used range.
                    Globals.ThisAddIn.Application.Cells(Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1, 1).value = "Stock In Trade"

                    ' sheetLastCol - 1 and sheetLastCol point at Trans_Dr and Trans_Cr at this
                    ' stage, so the amounts written there move with those columns below.
                    Globals.ThisAddIn.Application.Cells(Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count, 4).value = Txt_StockInTrade.Text.ToString()

                    Globals.ThisAddIn.Application.Cells(Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count, 6).value = Txt_StockInTrade.Text.ToString()

                    Globals.ThisAddIn.Application.Cells(Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count, sheetLastCol - 1).value = Txt_StockInTrade.Text.ToString()

                    Globals.ThisAddIn.Application.Cells(Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count, sheetLastCol).value = Txt_StockInTrade.Text.ToString()

                End If

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("D2:I2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:K").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try

                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                ' Same moves as in cmdOK_Click, ending with opening, movement and closing pairs in
                ' D:I.
                Globals.ThisAddIn.Application.ActiveSheet.Columns(sheetLastCol - 1).Select()
                Globals.ThisAddIn.Application.Selection.Cut

                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Select()
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight)
                Globals.ThisAddIn.Application.CutCopyMode = False

                Globals.ThisAddIn.Application.ActiveSheet.Columns(sheetLastCol).Select()
                Globals.ThisAddIn.Application.Selection.Cut

                Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select()
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight)
                Globals.ThisAddIn.Application.CutCopyMode = False

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True

            Catch ex As Exception

                ' A formatting failure is swallowed, and the form is still closed below with
                ' whatever the sheet holds.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True

            End Try

            EndProgressBar()

        Catch ex As Exception

            ' Any other failure shows ex.Message and returns before the form is closed.
            EndProgressBar()

            Try
                If connection IsNot Nothing Then connection.Close()
            Catch closeEx As Exception

            End Try
            connection = Nothing

            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Closing Ledger Balances could not be completed. " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub

        End Try

        ' Because this public method closes and disposes the form, a caller is left with a
        ' disposed form after any run that reaches this point.
        Me.Close()
        Me.Dispose()

        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub

    ''' <summary>
    ''' Using disposes the tip dialog once its modal ShowDialog returns.
    ''' </summary>
    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click

        Using Frm_TCAAT_TipOftheDay As New Frm_TCAAT_TipOftheDay
            Frm_TCAAT_TipOftheDay.ShowDialog()
        End Using

    End Sub

    Private Sub Frm_TallyTrialBalance_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' The shared QuickTip value is set on every load, choosing one of two labels according to
        ' TCAAT_Pro_SelectState.
        If TCAAT_Pro_SelectState = True Then
            QuickTip = "Closing Bal"
        Else
            QuickTip = "Closing Ledger Balances"
        End If

    End Sub

End Class
