' Builds a worksheet of stock item names whose closing balance is zero, read over ODBC, and copies
' the matching names into a column of the sheet the user started from. ListOfStockItems2Delete
' pulls the records into a new sheet through an Excel QueryTable and tidies its header. It then
' adds a lookup column to the sheet named by Org_ActShtName that repeats each column A value found
' in the new sheet. That column is moved into the new sheet, empty rows are removed and the
' workbook is saved. The shared fields DupShtName and RowCnt4LedTrans carry the new sheet's name
' and row count, and Org_ActShtName must name an existing sheet before the call.
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Interop.Excel
Partial Public Class Frm_importIntegratedMasters
    Inherits System.Windows.Forms.Form

    Private Sub ListOfStockItems2Delete()
        ' Screen redraw and Excel prompts are switched off so the many Select calls and the sheet,
        ' row and column deletions below run without dialogs.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim rawDump As String = Nothing
        Try
            GlobalVariable1.STartProgressBar()
            Dim dataConn As Object = Nothing
            Dim dataRset As Object = Nothing

            Dim xlQt As QueryTable
            Dim abc As Integer
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and ODBC DSNs are
                ' registered per bitness, so each branch opens the DSN that matches the running
                ' Excel.
                If IntPtr.Size = 4 Then
                    dataConn = CreateObject("ADODB.Connection")
                    dataConn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    dataConn = CreateObject("ADODB.Connection")
                    dataConn.Open("DSN=TallyODBC64_9000;")
                End If

            Catch ex As Exception
                ' A failed Open means the data source cannot be reached, so the method stops
                ' before any sheet is created.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not Connected.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End Try

            abc = 1
            Try
                dataRset = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is adUseClient, and Open's 1 and 3 are adOpenKeyset and
                ' adLockOptimistic; the query keeps only zero-balance items, sorted by name, so
                ' the new sheet's column A comes out in name order.
                dataRset.CursorLocation = 3
                dataRset.Open("Select $Name, $_ClosingBalance From StockItem Where $_ClosingBalance = 0 Order By $Name", dataConn, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' The connection opened but the query failed, so the open connection is closed
                ' before returning.
                GlobalVariable1.HttpReplace()
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                dataConn.Close()
                Return
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "StockItems2Delete"
                Catch ex As Exception
                    ' If a sheet named StockItems2Delete already exists, the rename throws and a
                    ' millisecond suffix from 0 to 999 is appended instead, for example
                    ' StockItems2Delete_417.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "StockItems2Delete_" & Now.Millisecond
                End Try
                ' The name is kept because later steps reselect this sheet and build a formula
                ' that refers to it by name.
                DupShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception
                End Try
                ' The QueryTable writes the recordset at A1 with field names as the header row,
                ' and Refresh performs the actual fetch.
                xlQt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=dataRset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                GlobalVariable1.cDs = New DataSet()
                xlQt.Refresh()
            Catch
                ' On any failure while adding or filling the sheet, both ADO objects are closed
                ' with their own errors ignored, and the original exception is rethrown to the
                ' catch that shows its message.
                Try
                    dataRset.Close()
                Catch
                End Try
                Try
                    dataConn.Close()
                Catch
                End Try
                Throw
            End Try
            dataConn.Close()
            dataConn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select

                ' Selects from A1 to the last filled header cell; the fields arrive as $Name and
                ' $_ClosingBalance, and removing "$" leaves Name and _ClosingBalance.
                Dim xlrange = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                xlrange.Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, _
                        SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                        ReplaceFormat:=False)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33


                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' Selecting row 2 before FreezePanes pins row 1, so the header stays visible while
                ' scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.Font.Bold = True

                ' RowCount includes the header, so 40 items give 41; it is taken before any rows
                ' are removed and later bounds the MATCH lookup range.
                Dim RowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                RowCnt4LedTrans = RowCount
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    ' Filters column B on non-blank values across A1:B{RowCount}, deletes the rows
                    ' 2 to RowCount that were selected before filtering, then clears the filter;
                    ' any error in this step is ignored.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & rowcount & "").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$B$" & rowcount & "").AutoFilter(Field:=2, Criteria1:="<>")
                    Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()

                Catch ex As Exception
                End Try

                Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Drops the closing-balance column, leaving only names in column A.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete

                Catch ex As Exception

                End Try
                Try
                    ' A new column B is inserted on the starting sheet, so its existing data from
                    ' column B onward shifts right rather than being overwritten.
                    Globals.ThisAddIn.Application.Sheets(Org_ActShtName & "").Select
                    Dim xlRowCntg As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "StockItems"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select
                    ' MATCH with 0 is an exact lookup of the row's column A value in DupShtName
                    ' rows 2 to RowCount; a hit repeats the value, a miss yields #N/A. With
                    ' RowCount 41 the range is R2C1:R41C1.
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=IF(MATCH(RC[-1]," & DupShtName & "!R2C1:R" & RowCount & "C1,0),RC[-1],"""")"

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select
                    ' The formula is filled down to this sheet's used row count, then pasted over
                    ' itself as values so it no longer depends on the new sheet, whose columns are
                    ' rearranged next.
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & xlRowCntg))
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & xlRowCntg & "").Select
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                    Globals.ThisAddIn.Application.CutCopyMode = CType(False, XlCutCopyMode)

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

                Catch ex As Exception
                    Throw
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select
                    ' Blanks the #N/A left in unmatched rows, so only matched names remain in
                    ' column B.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=XlLookAt.xlPart, _
                    SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                    ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select
                    ' Inserting the cut column at A of the new sheet pushes the queried list to
                    ' column B, which is then deleted, so the new sheet holds the matched column
                    ' aligned row for row with the starting sheet.
                    Globals.ThisAddIn.Application.Selection.Cut
                    Globals.ThisAddIn.Application.Sheets(DupShtName & "").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

                    Dim RowCntn As Long
                    Try
                        RowCntn = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                        ' Walks from the last used row upward so that deleting an empty row does
                        ' not shift rows not yet checked; CountA of 0 means the row has no
                        ' non-blank cell.
                        For iCl As Long = RowCntn To 1 Step -1
                            If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Rows(iCl)) = 0 Then
                                Dim xlRowRng = Globals.ThisAddIn.Application.ActiveSheet.Rows(iCl)
                                xlRowRng.EntireRow.Delete
                            End If
                        Next
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                    Catch ex As Exception
                    End Try
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
                ' Resets the starting sheet's selection left by the paste, then leaves the new
                ' sheet active when the workbook is saved.
                Globals.ThisAddIn.Application.Sheets(Org_ActShtName & "").Select
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Sheets(DupShtName & "").Select
                'AutoSave Started
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                ' Any error from the sheet work is shown here, and the shared sheet name is reset
                ' to Nothing after the failure.
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                DupShtName = Nothing
            End Try
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            ' The outermost catch only closes the progress bar, so errors that reach it end
            ' without a message.
            GlobalVariable1.EndProgressBar()
        End Try
    End Sub
End Class
