' Pulls the opening and closing balance of the selected ledger through an ODBC data source into a
' temporary worksheet, turns each balance into debit and credit amounts, and appends those rows
' below the data already on the sheet that was active when the method started. Adding_OpBal first
' records that sheet and its next free row. It then runs two ADO queries into query tables on a
' new sheet and rewrites the dates and amounts there. Finally it copies the data rows back, sorts
' the original sheet by date, voucher type and number, and deletes the temporary sheet. It shares
' state with the rest of the form through fields such as Org_ShtName, StartRowNumber, Ledger,
' TblName, StartDate1 and EndDate1, and EscapeSqlLiteral quotes every text value placed inside an
' SQL literal.
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Office.Interop.Excel
Imports PRISAREX_PF.DataProvider
Imports PRISAREX_PF.General_Utility
Imports PRISAREX_PRJ
Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel
Imports IText = iTextSharp.text
Imports ITextSharp.text.pdf
Imports System.Security
Partial Public Class Frm_Assurance_VerifyTrans
    Inherits System.Windows.Forms.Form

    Private Sub Adding_OpBal()
        ' The original sheet name and its next free row must be read before Sheets.Add makes a new
        ' sheet active; for a sheet whose used range covers rows 1 to 40, StartRowNumber is 41,
        ' where the new rows are later pasted.
        Org_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
        StartRowNumber = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count + 1
        Dim fromsdate As String = Nothing
        Dim tosdate As String = Nothing
        fromsdate = Trim(Txt_StartingPeriod.Text)
        tosdate = Trim(Txt_EndingPeriod.Text)
        Ledger = Selected_StockItem
        Dim sql As String = Nothing
        Dim sql1 As String = Nothing
        ' Both column lists return seven columns in the same order, so the opening query and the
        ' closing query stack into one table. The Debit and Credit columns are single-space
        ' placeholders that are filled later from the balance in the fifth column.
        sql = "'" & EscapeSqlLiteral(Txt_StartingPeriod.Text) & "' as [Date] ,$Name as [Ledger Name],'OB' as [VrcType],' ' as [VrcNo], $OpeningBalance,' ' as Debit,' ' as Credit"
        sql1 = "'" & EscapeSqlLiteral(Txt_EndingPeriod.Text) & "' as [Date] ,$Name as [Ledger Name],'CB' as [VrcType],' ' as [VrcNo], $_ClosingBalance,' ' as Debit, ' ' as Credit"

        Dim objCon As Object = Nothing
        Try
            Call STartProgressBar()
            Dim objrs As Object = Nothing
            Dim QT As Excel.QueryTable
            ' Open Connection and select records
            Try
                ' IntPtr.Size gives the bitness of the running process, 4 or 8 bytes, so the DSN
                ' chosen is the one whose ODBC driver matches that process.
                If IntPtr.Size = 4 Then                'For 32 bit operating system
                    objCon = CreateObject("ADODB.Connection")

                    objCon.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    objCon = CreateObject("ADODB.Connection")
                    objCon.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' The progress bar and screen updating are restored before each early Exit Sub,
                ' because the cleanup further down is skipped.
                Call EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ''If it is not connected with tally software
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Dim i As Integer = 1
            Try
                ' Dots and commas become spaces before the name is used in the query, so "Cash,
                ' Bank." becomes "Cash  Bank ".
                Ledger = Ledger.Replace(".", " ")
                Ledger = Ledger.Replace(",", " ")
            Catch ex As Exception

            End Try

            Try
                objrs = CreateObject("ADODB.Recordset")
                ' In ADO, 3 is adUseClient; the Open call's 1 and 3 are adOpenKeyset and
                ' adLockOptimistic.
                objrs.CursorLocation = 3                 'adUseClientBatch
                Dim led As String = REMOVEALPHA(Ledger)
                objrs.Open("Select " & sql & " from  Ledger Where $Name = '" & EscapeSqlLiteral(led) & "'", objCon, 1, 3)  'Open method for record satsfies the where condition
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                Call EndProgressBar()
                ' The connection is closed here because leaving early skips the Close further
                ' down.
                objCon.Close()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not Connected.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming fails if a sheet called TrailBalance already exists, so the fallback
                ' appends the current second, giving a name such as "TrailBalance_37"; TblName
                ' keeps whichever name was used so the sheet can be deleted later.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "TrailBalance"
                TblName = "TrailBalance"
            Catch ex As Exception
                TblName = "TrailBalance" & "_" & Now.Second
                Globals.ThisAddIn.Application.ActiveSheet.Name = TblName
            End Try

            Try
                Call Delimiters()
            Catch ex As Exception

            End Try
            ' Refreshing writes the query's header in row 1 and the opening-balance row under it,
            ' starting at A1 of the new sheet.
            QT = Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(objrs, Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))  'Adding query table
            QT.Refresh()
            Try
                objrs = CreateObject("ADODB.Recordset")

                objrs.CursorLocation = 3                 'adUseClientBatch
                Dim led As String = REMOVEALPHA(Ledger)
                objrs.Open("Select " & sql1 & " from  Ledger Where $Name = '" & EscapeSqlLiteral(led) & "'", objCon, 1, 3)  'Open method for record satsfies the where condition

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                Call EndProgressBar()
                objCon.Close()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not Connected.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Dim Op_rowcount As Integer
            ' With one matching ledger, rows 1 and 2 are used, so Op_rowcount is 3 and the
            ' closing-balance query table starts at A3 with its own header row.
            Op_rowcount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count + 1
            QT = Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(objrs, Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A" & Op_rowcount))  'Adding query table
            cDs = New DataSet()
            QT.Refresh()
            objCon.Close()
            objCon = Nothing
            Try
                ' An invalid StartDate1 or EndDate1 makes CDate throw, and control passes to the
                ' catch at the end of this block, which shows the message.
                Dim sDate As Date = CDate(StartDate1)
                Dim Edate As Date = CDate(EndDate1)
                ' Alerts stay off until after the temporary sheet is deleted, so Excel does not
                ' ask for confirmation.
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Dim rng As Object
                ' Only the header row, from A1 rightward to the last contiguous cell, is searched,
                ' so the "$" prefix is removed from column names and not from data.
                rng = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight) _
                    )
                rng.Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' Deleting row Op_rowcount removes the second query's header, so in the example
                ' the closing row moves up from 4 to 3.
                Globals.ThisAddIn.Application.Rows(Op_rowcount & ":" & Op_rowcount).select()
                Globals.ThisAddIn.Application.Selection.entirerow.delete(Shift:=XlDirection.xlUp)
                Dim rowcntr As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
                Dim i1 As Integer = 2
                ' Rows above Op_rowcount come from the opening query and take the start date; the
                ' rest take the end date, so row 2 gets StartDate1 and row 3 gets EndDate1.
                For i1 = 2 To rowcntr
                    If i1 < Op_rowcount Then
                        Globals.ThisAddIn.Application.Cells(i1, 1).value = sDate
                    Else
                        Globals.ThisAddIn.Application.Cells(i1, 1).value = Edate
                    End If
                    Try
                        ' A positive balance in column 5 goes to Credit in column 7; zero or
                        ' negative goes to Debit in column 6 as its absolute value. So 1500 gives
                        ' Credit 1500 and Debit 0, and -1500 gives Debit 1500 and Credit 0. A
                        ' value that cannot be compared is skipped for that row only.
                        If Globals.ThisAddIn.Application.Cells(i1, 5).value > 0 Then
                            Globals.ThisAddIn.Application.Cells(i1, 7).value = Globals.ThisAddIn.Application.Cells(i1, 5).value
                            Globals.ThisAddIn.Application.Cells(i1, 6).value = 0
                        Else
                            Globals.ThisAddIn.Application.Cells(i1, 7).value = 0
                            Globals.ThisAddIn.Application.Cells(i1, 6).value = Math.Abs(Globals.ThisAddIn.Application.Cells(i1, 5).value)
                        End If

                    Catch ex As Exception

                    End Try

                Next
                ' Once the balance column is removed, Debit and Credit shift to columns E and F,
                ' which are formatted later.
                Globals.ThisAddIn.Application.ActiveSheet.Columns(5).EntireColumn.Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes keeps the header row fixed.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Dim OpRowcnt1 As String
                OpRowcnt1 = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address
                ' Turning "$A$1:$F$3" into "$A$2:$F$3" leaves out the header, so the sort and the
                ' copy below handle data rows only.
                OpRowcnt1 = OpRowcnt1.Replace("$A$1", "$A$2")
                Globals.ThisAddIn.Application.ActiveSheet.range(OpRowcnt1).select()
                Try
                    With Globals.ThisAddIn.Application.ActiveSheet.Sort
                        .SortFields.Clear()
                        ' The key is the second selected column, Ledger Name.
                        .SortFields.Add(Globals.ThisAddIn.Application.Selection.Columns(2), Order:=Excel.XlSortOrder.xlAscending)
                        .SetRange(Globals.ThisAddIn.Application.Selection)
                        .Apply()
                    End With
                Catch EX As Exception

                End Try
                Globals.ThisAddIn.Application.Cells(1, 1).select()

                ' The data rows without the header are copied and pasted at StartRowNumber on the
                ' original sheet, below its existing rows.
                Globals.ThisAddIn.Application.ActiveSheet.range(OpRowcnt1).select()

                Globals.ThisAddIn.Application.Selection.Copy()
                Try
                    ' If the original sheet cannot be selected, the error is ignored and the paste
                    ' goes to whichever sheet is active.
                    Globals.ThisAddIn.Application.Sheets(Org_ShtName).Select

                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & StartRowNumber & "").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                OpRowcnt1 = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address
                OpRowcnt1 = OpRowcnt1.Replace("$A$1", "$A$2")
                Globals.ThisAddIn.Application.ActiveSheet.range(OpRowcnt1).select()
                Try
                    With Globals.ThisAddIn.Application.ActiveSheet.Sort
                        .SortFields.Clear()
                        .SortFields.Add(Globals.ThisAddIn.Application.Selection.Columns(2), Order:=Excel.XlSortOrder.xlAscending)
                        .SetRange(Globals.ThisAddIn.Application.Selection)
                        .Apply()
                    End With
                Catch EX As Exception

                End Try
                Try
                    Dim dltrowidx As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Dim lastCellValue As Object = Globals.ThisAddIn.Application.ActiveSheet.Cells(dltrowidx, 1).Value
                    ' The bottom row of the used range after the sort is deleted only when its
                    ' first cell is empty, and the workbook saved; a failure at either step is
                    ' ignored.
                    If lastCellValue Is Nothing OrElse CStr(lastCellValue).Trim() = "" Then Globals.ThisAddIn.Application.ActiveSheet.Cells(dltrowidx, 1).EntireRow.Delete()
                    Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Catch EX As Exception

                End Try

                Dim sheetAddr As String = Globals.ThisAddIn.Application.ActiveSheet.usedRange.address
                ' An address such as "$A$1:$F$40" becomes "A1:F40", and splitting it gives "A1"
                ' and "F40".
                sheetAddr = sheetAddr.Replace("$", "")
                Dim xtra_columns() As String = sheetAddr.Split(":")
                Try
                    ' The whole original sheet, with row 1 kept as a header, is ordered by date in
                    ' A, then voucher type in C, then voucher number in D. On the same date, "CB"
                    ' rows therefore sort before "OB" rows.
                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_ShtName).Sort
                        .SortFields.Clear()
                        .SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                        .SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("C2:C1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                        .SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                        .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                        .Header = XlYesNoGuess.xlYes
                        .MatchCase = False
                        .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                        .SortMethod = XlSortMethod.xlPinYin
                        .Apply()
                    End With
                Catch ex As Exception

                End Try
                Try
                    ' The format of A2 is copied to all of column A, so the whole column, header
                    ' included, takes the format of the first data cell.
                    Globals.ThisAddIn.Application.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.Range("A1:A1048576").Select()
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteFormats, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=False)
                    Globals.ThisAddIn.Application.CutCopyMode = False
                    Globals.ThisAddIn.Application.Range("A2").Select()
                Catch ex As Exception

                End Try

                ' The temporary sheet is deleted by the name held in TblName, which also covers
                ' the seconds-suffixed fallback name.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TblName).delete
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.Sheets(Org_ShtName).Select
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

                    ' Columns A, D, E and F are right-aligned, and after the balance column was
                    ' removed E and F hold Debit and Credit.
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.font.bold = True
                Catch ex As Exception

                End Try
                Try
                    ' Comma style is applied to Debit and Credit in E:F.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
                ' DisplayAlerts is turned back on here because an error may have left it off since
                ' it was disabled above.
                Call EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        Catch ex As Exception
            ' objCon is set to Nothing after its normal Close, so this check prevents a second
            ' Close when the failure happens later.
            If objCon IsNot Nothing Then objCon.Close()
            Call EndProgressBar()

        End Try
    End Sub

    ''' <summary>
    ''' Each single quote is doubled so a value such as "A'B" becomes "A''B" and stays inside its
    ''' quoted literal; Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function EscapeSqlLiteral(ByVal value As String) As String
        If value Is Nothing Then Return String.Empty
        Return value.Replace("'", "''")
    End Function
End Class
