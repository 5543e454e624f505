' Reshapes a ledger voucher worksheet so each voucher carries its item lines, working entirely
' through the active sheet and selection of the host Excel application. Classify_LedgerName first
' counts rows per voucher number with a SQL query over the active sheet, has a FrmNavigate
' instance load and export that result, then reads the counts back and deletes the result sheet.
' The counts are used to pad each voucher on the sheet named by First_ShtName with blank rows,
' fill those rows from above, and paste six value columns from the sheet named by
' Inv_DeletedShtName next to them row for row. State passes through form-level fields such as
' Ary_VchNo, Ary_CntVchNo, First_ShtName and Inv_DeletedShtName, and the steps must run in order
' because each one relies on the sheet and selection the previous step left. Most steps swallow
' their exceptions, so a failing step is skipped and the later steps still run.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel

Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Steps run strictly top to bottom; only a failure in the first block ends the method early,
    ''' every later block catches its own errors and lets the next block run.
    ''' </summary>
    Private Sub Classify_LedgerName()
        Try

            ' Alerts are off so the sheet deletions further down do not stop for confirmation.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            STartProgressBar()
            Dim accessdatabasename As String
            Dim CurrentSheet As String
            Dim vSQLstring As String
            Dim SqlInvName As String
            SqlInvName = "LedgerVoucher_Classify"
            GFName = "LedgerVoucher_Classify"
            CurrentSheet = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' Groups the active sheet by VchNo and counts the rows in each group, sorted
            ' ascending. The sheet is named as a table with a trailing $, so a sheet called Ledger
            ' is read as [Ledger$]. Because IsNull yields True or False rather than Null, COUNT
            ' counts every row of the group.
            vSQLstring = "Select [VchNo] As ClassifyOn_VchNo,COUNT(IsNull([VchNo])) As CountOfVchNo FROM [" & CurrentSheet & "$] Group By [VchNo] Order By [VchNo] Asc"
            gREQryStr = vSQLstring
            Dim DSN As String = ""

            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim i As New FrmNavigate
            With i

                ' Only an exception in this block ends the method; when FrmResultsEarlyBinding
                ' returns False or the first table of cDs is empty, nothing is loaded or exported
                ' but Step 1 still runs on whatever sheet is active.
                If FrmResultsEarlyBinding() = True Then
                    If cDs.Tables(0).Rows.Count = 0 Then
                    Else
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ScreenUpdating = False
                        i.LoadClassify()
                        i.ExportToExcel()
                    End If
                End If

            End With

        Catch ex As Exception
            ' Leaves before any sheet is read or deleted, so a failed query leaves the workbook
            ' untouched by the steps below.
            Exit Sub
        End Try
        '************************************* 
        'Step 1:
        Try
            ' Step 1 reads whichever sheet is now active, taking voucher numbers from column A and
            ' their counts from column B, starting below the header row.
            Org_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Ary_VchNo.Clear()
            Ary_CntVchNo.Clear()
            ' UsedRange.Rows.Count is used as the last row, which holds only while the used range
            ' starts in row 1.
            Dim rCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            For i As Integer = 2 To rCount
                Dim VchNo As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A" & i & "").Value
                ' Ary_VchNo and Ary_CntVchNo are filled in parallel, so index i of one always
                ' pairs with index i of the other in Step 2.
                Ary_VchNo.Add(VchNo)
                Dim GroupCnt As String = Globals.ThisAddIn.Application.ActiveSheet.Range("B" & i & "").Value
                Ary_CntVchNo.Add(GroupCnt)
            Next
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' The sheet that was just read is deleted; from here on only the two arrays hold the
            ' counts.
            Globals.ThisAddIn.Application.Sheets(Org_ShtName).Delete()
        Catch ex As Exception
        End Try
        '************************************* 
        'Step 2:
        Try
            ' Step 2 works on the First_ShtName sheet and searches column E for each voucher
            ' number in the order the query sorted them.
            Globals.ThisAddIn.Application.Sheets(First_ShtName).Select()
            For i As Integer = 0 To Ary_VchNo.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
                ' Find starts after the active cell, which is the previous match, and matches the
                ' whole cell in column E. If a voucher is not found, it is skipped and Step 2
                ' goes on with the next voucher.
                Dim FoundCell As Microsoft.Office.Interop.Excel.Range = Globals.ThisAddIn.Application.Selection.Find(What:=Ary_VchNo.Item(i).ToString, After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False)
                If FoundCell Is Nothing Then Continue For
                FoundCell.Select()
                Dim FoundAddress As String = Globals.ThisAddIn.Application.Selection.Address
                ' The found address, such as $E$5, goes through REMOVENUMERIC and CInt and is used
                ' as the row of the match; one is added so insertion starts just below it.
                FoundAddress = REMOVENUMERIC(FoundAddress)
                Dim sRowNo As Integer = CInt(FoundAddress) + 1
                Try
                    Dim suCount As String = Ary_CntVchNo.Item(i).ToString
                    ' The count text is converted implicitly; a non-numeric count throws and is
                    ' caught below, skipping only this voucher, while a count of 0 or 1 inserts
                    ' nothing.
                    Dim luCount As Integer = suCount
                    If luCount = 1 Then
                    Else
                        ' Inserts count minus one rows, so the voucher spans as many rows as the
                        ' query counted. Example: a voucher found at E5 with count 3 gives sRowNo
                        ' 6; two inserts at row 6 leave rows 6 and 7 blank and push the old row 6
                        ' to row 8, so the voucher fills rows 5 to 7.
                        For j As Integer = 1 To luCount - 1
                            Globals.ThisAddIn.Application.Rows("" & sRowNo & ":" & sRowNo & "").Select()
                            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlDown, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                        Next

                    End If
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
        '*************************************
        'Step 4: Formation of Grouping

        Try
            ' Step 4 fills the rows inserted in Step 2 by copying each voucher's values down in
            ' these five columns.
            Dim Sub_01 As New ArrayList
            Sub_01.Add("Date")
            Sub_01.Add("LedgerName")
            Sub_01.Add("CorrLedgerName")
            Sub_01.Add("VchType")
            Sub_01.Add("VchNumber")

            Dim Org_ShtNameStep4 As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Dim Sub_Name As String = Nothing
            Dim Sub_NameRe As String = Nothing
            Dim OriginCell As Integer = 0
            Dim rcount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Dim ccount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            For i As Integer = 0 To Sub_01.Count - 1
                Sub_Name = Sub_01.Item(i).ToString
                ' Header names are compared with every character other than letters, digits and
                ' underscore removed on both sides, so a header written as "Corr. Ledger Name"
                ' still matches CorrLedgerName.
                Sub_NameRe = System.Text.RegularExpressions.Regex.Replace(Sub_Name, "[^A-Za-z0-9_]", "")
                OriginCell = 0
                Try
                    Dim c As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                    Dim CValue As String = Nothing
                    ' Takes the first column from the left whose cleaned row 1 header matches; a
                    ' header missing from the sheet leaves OriginCell at 0 and the column is
                    ' skipped.
                    For j As Integer = 1 To c
                        CValue = Convert.ToString(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value)
                        CValue = System.Text.RegularExpressions.Regex.Replace(CValue, "[^A-Za-z0-9_]", "")
                        If CValue = Sub_NameRe Then
                            OriginCell = j
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                End Try
                If OriginCell = 0 Then Continue For
                Globals.ThisAddIn.Application.Worksheets(Org_ShtNameStep4).Select()
                Dim SelRange As Microsoft.Office.Interop.Excel.Range
                ' The range starts at row 3, so the first data row in row 2 is always kept and can
                ' serve as the source for the row below it.
                SelRange = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(3, OriginCell), Globals.ThisAddIn.Application.Cells(rcount, OriginCell))
                SelRange.Select()
                Dim CellNFCode As String = Nothing
                ' Right after Select the active cell is the first cell of the range, so this is
                ' the number format of row 3, saved because Clear below also removes formatting.
                CellNFCode = Globals.ThisAddIn.Application.ActiveCell.NumberFormat
                Dim Cell_Value As String = Nothing
                Try
                    ' Cells whose value reads as an empty string are fully cleared, so cells that
                    ' only look blank count as true blanks for SpecialCells later. A cell holding
                    ' an error value fails the conversion and ends the loop early.
                    For Each Cell As Microsoft.Office.Interop.Excel.Range In SelRange
                        Cell_Value = Cell.Value
                        If Cell_Value = "" Then
                            Cell.Clear()
                        End If
                    Next
                Catch ex As Exception
                End Try
                ' RowNo stays 1 when the column has no empty cell, so the fill range then starts
                ' at the header row.
                Dim RowNo As Integer = 1
                SelRange.Select()
                Try
                    For Each Cell As Microsoft.Office.Interop.Excel.Range In SelRange
                        Cell_Value = Cell.Value
                        If Cell_Value = "" Then
                            ' An address such as $C$7 splits on $ into "", "C" and "7", so item 2
                            ' is the row number 7.
                            RowNo = Split(Cell.Address, "$")(2)
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                End Try
                'Select the worksheet.
                Globals.ThisAddIn.Application.Worksheets(Org_ShtNameStep4).Select()
                Dim SelCell As Microsoft.Office.Interop.Excel.Range
                SelCell = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(RowNo, OriginCell), Globals.ThisAddIn.Application.Cells(rcount, OriginCell))
                SelCell.Select()
                Try
                    ' SpecialCells raises an error when the range has no blank cells; that is
                    ' caught and the column is left as it is.
                    Globals.ThisAddIn.Application.Selection.SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeBlanks).Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    ' Every blank cell takes the formula for the cell directly above it. Filled
                    ' cells read from each other in turn, so a run of blank rows all take the
                    ' voucher's value from its first row.
                    Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"
                    ' Writing the range's values back over itself turns the fill formulas into
                    ' constants, so the values do not change when rows or sheets change later.
                    SelCell.Value = SelCell.Value
                    ' Puts back the number format saved from row 3, because Clear removed the
                    ' format of the emptied cells.
                    Globals.ThisAddIn.Application.Selection.NumberFormat = CellNFCode
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                Catch ex As Exception
                End Try


            Next
        Catch ex As Exception
        End Try

        Try
            Dim lc As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            ' The six new headers go directly after the last used column, so the six columns
            ' pasted below line up under them.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, lc + 1).Value = "Items"
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, lc + 2).Value = "Quantity"
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, lc + 3).Value = "UOM"
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, lc + 4).Value = "Rate"
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, lc + 5).Value = "DebitValue"
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, lc + 6).Value = "CreditValue"


            Globals.ThisAddIn.Application.Sheets(Inv_DeletedShtName).Select()
            Try

                ' Removing G:H first means C:H now covers the six columns that are copied next.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("G:H").select()
                Globals.ThisAddIn.Application.Selection.Delete(shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)
            Catch ex As Exception
            End Try
            Dim rucnt As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            ' Copies from row 2 down to the inventory sheet's last used row and pastes as values
            ' starting at row 2, so row r there lands on row r of the First_ShtName sheet. This is
            ' why Step 2 padded each voucher to its row count.
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2:H" & rucnt & "").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.Sheets(First_ShtName).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(2, lc + 1).select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Globals.ThisAddIn.Application.CutCopyMode = False

            With Globals.ThisAddIn.Application
                .DisplayAlerts = False
                Try
                    ' Only when Chk_InvTrans is checked, column B is rebuilt from both sheets.
                    ' Inserting the copied column at B shifts the original column B to C, and that
                    ' shifted column is what the formula reads.
                    If Chk_InvTrans.Checked = True Then
                        Globals.ThisAddIn.Application.Sheets(Inv_DeletedShtName).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
                        Globals.ThisAddIn.Application.Selection.Copy()
                        Globals.ThisAddIn.Application.Sheets(First_ShtName).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
                        Globals.ThisAddIn.Application.Selection.Insert(shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        Dim ruCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                        ' RC[8] is column J and RC[1] is column C, which now holds the original
                        ' column B. Where J on a row is empty, B takes column B of the inventory
                        ' sheet on the same row; otherwise it keeps the original value from C.
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=IF(RC[8]="""",'" & Inv_DeletedShtName & "'!RC,RC[1])"

                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                        Try
                            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & ruCount & ""))
                        Catch ex As Exception
                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & ruCount & "").Select()
                        Globals.ThisAddIn.Application.Selection.Copy()
                        ' The formula points at the inventory sheet, which is deleted a few lines
                        ' down; pasting as values first keeps the results from turning into
                        ' reference errors.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select() : Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False) : Globals.ThisAddIn.Application.CutCopyMode = False
                        ' After the merge, column C still holds the original column B; deleting it
                        ' leaves only the merged column in B.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    End If
                Catch ex As Exception
                End Try
            End With

            With Globals.ThisAddIn.Application
                ' The inventory sheet has served its purpose once its columns are pasted, so it is
                ' removed and only the First_ShtName sheet remains as the result.
                .Sheets(Inv_DeletedShtName).Delete()
            End With
            With Globals.ThisAddIn.Application
                .Sheets(First_ShtName).Select()
                .ActiveSheet.Columns.Autofit()
            End With

        Catch ex As Exception
        End Try

        Try
            With Globals.ThisAddIn.Application
                .Rows("1:1").Select()
                ' Each header is found in row 1 and its address is passed to REMOVEALPHA; the
                ' result is then used as a column letter in Columns. If a header cannot be found,
                ' Find returns Nothing, Select throws, and the rest of the formatting in this
                ' block is skipped.
                .Selection.Find(What:="Items", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            End With
            Dim ColNme As String = Globals.ThisAddIn.Application.Selection.Address
            ColNme = REMOVEALPHA(ColNme)
            Globals.ThisAddIn.Application.ActiveSheet.Columns("" & ColNme & ":" & ColNme & "").Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
                .MergeCells = False
            End With
            Globals.ThisAddIn.Application.Rows("1:1").Select()
            With Globals.ThisAddIn.Application
                .Selection.Find(What:="Quantity", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            End With
            Dim ColQuantity As String = Globals.ThisAddIn.Application.Selection.Address
            ColQuantity = REMOVEALPHA(ColQuantity)
            Globals.ThisAddIn.Application.ActiveSheet.Columns("" & ColQuantity & ":" & ColQuantity & "").Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
                .MergeCells = False
            End With

            Globals.ThisAddIn.Application.Rows("1:1").Select()
            With Globals.ThisAddIn.Application
                .Selection.Find(What:="UOM", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            End With
            Dim ColUOM As String = Globals.ThisAddIn.Application.Selection.Address
            ColUOM = REMOVEALPHA(ColUOM)
            Globals.ThisAddIn.Application.ActiveSheet.Columns("" & ColUOM & ":" & ColUOM & "").Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
                .MergeCells = False
            End With

            Globals.ThisAddIn.Application.Rows("1:1").Select()
            With Globals.ThisAddIn.Application
                .Selection.Find(What:="Rate", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            End With
            Dim ColRate As String = Globals.ThisAddIn.Application.Selection.Address
            ColRate = REMOVEALPHA(ColRate)
            Globals.ThisAddIn.Application.ActiveSheet.Columns("" & ColRate & ":" & ColRate & "").Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
                .MergeCells = False
            End With


            Globals.ThisAddIn.Application.Rows("1:1").Select()
            With Globals.ThisAddIn.Application
                .Selection.Find(What:="DebitValue", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            End With
            Dim ColDebitValue As String = Globals.ThisAddIn.Application.Selection.Address
            ColDebitValue = REMOVEALPHA(ColDebitValue)
            Globals.ThisAddIn.Application.ActiveSheet.Columns("" & ColDebitValue & ":" & ColDebitValue & "").Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
                .MergeCells = False
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Columns("" & ColDebitValue & ":" & ColDebitValue & "").Select()
            ' Debit and credit columns get the workbook's Comma style for thousands-separated
            ' amounts, while the other item columns only get alignment.
            Globals.ThisAddIn.Application.Selection.Style = "Comma"


            Globals.ThisAddIn.Application.Rows("1:1").Select()
            With Globals.ThisAddIn.Application
                .Selection.Find(What:="CreditValue", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            End With
            Dim ColCreditValue As String = Globals.ThisAddIn.Application.Selection.Address
            ColCreditValue = REMOVEALPHA(ColCreditValue)
            Globals.ThisAddIn.Application.ActiveSheet.Columns("" & ColCreditValue & ":" & ColCreditValue & "").Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
                .MergeCells = False
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Columns("" & ColCreditValue & ":" & ColCreditValue & "").Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            ' Centres the header cells from Items through CreditValue; this relies on Items coming
            ' first and CreditValue last, in the order the headers were written.
            Globals.ThisAddIn.Application.ActiveSheet.Range("" & ColNme & "1:" & ColCreditValue & "1").Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
                .MergeCells = False
            End With
            ' Column D is set to justified alignment; this uses the fixed letter D, not a header
            ' search, so it tracks whichever column ends up in D after the inserts and deletes
            ' above.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlBoth
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
                .MergeCells = False
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
        End Try

        Try
            ' The Narration column is kept only when Chk_DisplayNarration is checked; otherwise it
            ' is found by its header and deleted. A missing Narration header makes Find return
            ' Nothing, and the error is caught.
            If Chk_DisplayNarration.Checked = True Then
            Else
                '****************************
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                Globals.ThisAddIn.Application.Selection.Find(What:="Narration", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                Dim Narration_Col As String = Globals.ThisAddIn.Application.Selection.Address
                Narration_Col = REMOVEALPHA(Narration_Col)
                Globals.ThisAddIn.Application.ActiveSheet.Columns("" & Narration_Col & ":" & Narration_Col & "").EntireColumn.Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                '****************************
            End If
        Catch ex As Exception
        End Try

        Dim CSName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
        ' Records the name of the sheet that is active at the end. This runs outside every Try, so
        ' it also runs when any of the steps above failed.
        Ary_AppendFileNames.Add(CSName)

    End Sub
End Class
