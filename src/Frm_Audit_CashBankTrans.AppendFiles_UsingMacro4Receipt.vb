' Builds one merged receipt sheet in the active Excel workbook by selecting cells and acting on
' the selection, so nearly every step depends on the sheet and range the step before left active.
' Data flows from the sheets listed in Ary_PaymentAndReceiptShtNames into a new sheet whose name
' comes from GlobalVariable1.ListOfSheetNames, one block under another from column B.
' Ary_SelectedCells is cleared, then filled during the copy with each block's label cell, then
' read back for shading. The labels are filled down before any rows are deleted, so every kept row
' still carries its source sheet name even when a block's first row is removed.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Text.RegularExpressions


Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Merges the receipt ledger sheets into one new sheet, labels each block with its source sheet
    ''' in column A, then formats the sheet and removes rows. A failed merge ends the routine; every
    ''' later failing step is swallowed and the steps after it still run.
    ''' </summary>
    Private Sub AppendFiles_UsingMacro4Receipt()

        Dim CorrLedgerName As String


        ' Activates the first listed sheet so that the next line can read its actual name from
        ' Excel.
        Globals.ThisAddIn.Application.Sheets(Ary_PaymentAndReceiptShtNames(0).ToString).Select()



        CorrLedgerName = Globals.ThisAddIn.Application.ActiveSheet.Name
        ''Clear arraylist
        Ary_SelectedCells.Clear()

        Try
            ''Create a temporary sheet 
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(CorrLedgerName))

            Dim key As String = "CashRctGr10000"

            Dim TmpsheetName As String = GlobalVariable1.ListOfSheetNames(key)

            ''Rename the temp sheet
            Globals.ThisAddIn.Application.ActiveSheet.name = TmpsheetName
            Globals.ThisAddIn.Application.Range("A1").Select()
            ' Writes the literal text "CorrLedgerName" as the column A header, not the value of
            ' the variable.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CorrLedgerName"
            ''Create an ArrayList to store the sheetNames which is a part of selection
            Dim AryList_ShtName As New ArrayList
            ' The "$" suffix is stripped again inside the loop, so this entry resolves to the same
            ' sheet as the others.
            AryList_ShtName.Add(CorrLedgerName & "$")

            ''Add all the sheet names to arraylist into the loop

            For i As Integer = 0 To Ary_PaymentAndReceiptShtNames.Count - 1
                ' Index 0 is skipped because that sheet was already added above under the name
                ' read from Excel.
                If i = 0 Then
                    Continue For
                Else
                    AryList_ShtName.Add(Ary_PaymentAndReceiptShtNames(i).ToString)
                End If
            Next i

            ''Loop for Each sheet in the ArrayList
            Dim rwID As Integer = 0
            For j As Integer = 0 To AryList_ShtName.Count - 1
                Dim shtName As String = AryList_ShtName(j).ToString
                ' For j = 0 this turns "Sheet1$" back into "Sheet1", and it leaves names without
                ' "$" unchanged.
                shtName = shtName.Replace("$", "")
                ''SheetName adding here and selected

                Globals.ThisAddIn.Application.Sheets(shtName).Select()

                ' For a used range of "$A$1:$K$250", splitting on ":" and dropping "$" gives
                ' "K250". A single-cell used range has no ":", so its one cell is both corners.
                Dim Rng As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Dim RngSplit() As String = Rng.Split(":")
                If RngSplit.Length = 1 Then RngSplit = New String() {Rng, Rng}
                RngSplit(1) = RngSplit(1).Replace("$", "")

                ''Copy the data from all avilable sheet and paste into Stored sheet
                If j = 0 Then
                    ' Only the first sheet is copied from row 1, so its header becomes the merged
                    ' sheet's header row. Every later sheet starts at row 2 to drop its repeated
                    ' header.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & RngSplit(1) & "").Select()
                Else
                    ' Skips a sheet whose used range ends before row 2. For a used range of A1:K1,
                    ' 1 + 1 - 1 = 1, so a header-only sheet adds no block and no label.
                    If Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Row + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count - 1 < 2 Then Continue For
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & RngSplit(1) & "").Select()
                End If
                ''Copy the data from all avilable sheet and paste into Stored sheet
                Globals.ThisAddIn.Application.Selection.Copy

                Globals.ThisAddIn.Application.Sheets(TmpsheetName).Select()

                ' Pastes one column to the right so that column A stays free for the sheet labels.
                ' On the first pass rwID is 0, so the paste lands at B1.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B" & rwID + 1 & "").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste
                Globals.ThisAddIn.Application.CutCopyMode = False
                ''Add the Selected cells list to arraylist

                If j = 0 Then
                    ' The first block's row 1 is the header, so its label goes in row 2. Later
                    ' blocks are labelled on their first pasted row.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & rwID + 2 & "").Select()
                    Ary_SelectedCells.Add("A" & rwID + 2 & "")
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & rwID + 1 & "").Select()
                    Ary_SelectedCells.Add("A" & rwID + 1 & "")
                End If


                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = shtName
                ' A1 is filled, so the used range starts at row 1 and its row count equals the
                ' last used row. For example, a 50-row first sheet gives rwID = 50. A second sheet
                ' with rows 2 to 30 is then pasted at B51:B79, labelled at A51, and rwID becomes
                ' 79.
                rwID = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count


                Try
                    Globals.ThisAddIn.Application.Sheets(shtName).Select()
                    ' Leaves each source sheet with only A1 selected. Any error here is ignored,
                    ' so it does not end the merge.
                    Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Catch ex As Exception

                End Try

            Next
            ''Fill the blank ledger names
            Try
                Dim RenameColumn As String = Nothing

                Dim FirstColumn As String = Nothing
                Dim StartCol As Integer = 1
                ' Despite its name, Endcol holds the last data row and is used as a row bound.
                Dim Endcol As Integer = rwID
                Dim LastColumn As Integer
                LastColumn = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

                RenameColumn = "CorrLedgerName"
                FirstColumn = System.Text.RegularExpressions.Regex.Replace(RenameColumn, "[^A-Za-z0-9_]", "")
                Dim S As Object = Globals.ThisAddIn.Application.Worksheets(TmpsheetName).Select

                ' Starts at row 3 because A1 holds the header and A2 the first label.
                Dim myRng As Excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(3, StartCol), Globals.ThisAddIn.Application.Cells(Endcol, StartCol))
                S = Nothing
                myRng.Select()

                ''Check and clear empty cells
                Dim NumFrmt As String = Nothing
                ' After myRng.Select the active cell is A3, so this captures A3's number format
                ' for the filled cells.
                NumFrmt = Globals.ThisAddIn.Application.ActiveCell.NumberFormat
                Dim cellValue As String = Nothing
                Try
                    For Each _cell As Excel.Range In myRng
                        cellValue = _cell.Value()
                        ' Empty cells convert to "" as well, so this test matches both truly empty
                        ' cells and cells holding an empty string. Clearing the latter lets
                        ' SpecialCells count them as blanks.
                        If cellValue = "" Then
                            _cell.Clear()
                        End If
                    Next
                Catch ex As Exception

                End Try
                ''Find the first empty cell
                Dim cel As Integer = 1
                myRng.Select()
                Try
                    For Each _cell As Excel.Range In myRng
                        cellValue = _cell.Value()
                        If cellValue = "" Then
                            ' An address such as "$A$5" splits on "$" into "", "A", "5", so index
                            ' 2 gives row 5. If no cell is empty, cel stays 1 and the fill range
                            ' begins at A1.
                            cel = Split(_cell.Address, "$")(2)
                            Exit For
                        End If
                    Next
                Catch ex As Exception

                End Try


                Dim RngStrt As Object = Globals.ThisAddIn.Application.Worksheets(TmpsheetName).Select
                Dim FillRng As Excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(cel, StartCol), Globals.ThisAddIn.Application.Cells(Endcol, StartCol))

                RngStrt = Nothing
                FillRng.Select()

                Try

                    ' SpecialCells raises an error when the range has no blanks. The Catch then
                    ' skips the whole fill-down.
                    Globals.ThisAddIn.Application.Selection.SpecialCells(Excel.XlCellType.xlCellTypeBlanks).Select()

                    Globals.ThisAddIn.Application.Selection.ClearContents
                    ' Each blank refers to the cell directly above it, so a blank run after a
                    ' label takes that label, cell after cell, down to the next label.
                    Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"
                    With FillRng
                        ' Replaces the formulas with their current values, so later row deletions
                        ' cannot break the references.
                        .Value = .Value
                    End With
                    Globals.ThisAddIn.Application.Selection.NumberFormat = NumFrmt
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                Catch ex As Exception

                End Try

            Catch ex As Exception

            End Try


            ''copy the ledgername if its blank
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select
                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & rwID & "").Select
                ' Gives the label column the same formatting as B2, the first data row, without
                ' copying any values.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteFormats, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select

            Globals.ThisAddIn.Application.Selection.Copy
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' This step sits outside an inner Try, so a failure here falls to the outer Catch and
            ' ends the routine before the filtering steps.
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteFormats, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)

            Try
                ' Shades the starting label cell of each copied block, using the addresses
                ' recorded during the copy loop.
                For i As Integer = 0 To Ary_SelectedCells.Count - 1
                    Dim strRange As String = Ary_SelectedCells(i).ToString
                    Globals.ThisAddIn.Application.ActiveSheet.Range(strRange & "").Select()
                    With Globals.ThisAddIn.Application.Selection.Interior
                        .Pattern = Excel.Constants.xlBoth
                        .PatternColorIndex = Excel.Constants.xlAutomatic
                        .ThemeColor = Excel.XlThemeColor.xlThemeColorAccent1
                        .TintAndShade = 0.599993896298105
                        .PatternTintAndShade = 0
                    End With
                Next
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.Cells.Select()
            Globals.ThisAddIn.Application.Cells.EntireColumn.Autofit

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

        Catch ex As Exception
            Exit Sub
        End Try

        Try
            ' Recounts the used rows because the fill-down and format pastes may have changed the
            ' used range.
            Dim FinalLastrwID As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

            Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & FinalLastrwID & "").Select
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Excel.Constants.xlLeft
                .VerticalAlignment = Excel.Constants.xlTop
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' Called with no arguments on A1, AutoFilter toggles filter arrows on the region
            ' around A1. The filters applied later with Field arguments depend on this.
            Globals.ThisAddIn.Application.Selection.AutoFilter
        Catch ex As Exception

        End Try


        Try
            ' Turns off Excel's confirmation prompts so that the column and row deletions below
            ' run without asking.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Delete
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Select
            ' With LookAt set to xlPart, every "-" inside a cell's text is removed, not only cells
            ' consisting of a single hyphen.
            Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Catch ex As Exception

        End Try

        ''Delete Zero Values Records
        Try
            ' Recounted here because column deletion and earlier steps may have changed the used
            ' range.
            Dim LstrwID As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & LstrwID & "").Select
            ' Field 7 is column G (Credit) of A:H: a cash receipt is the cash ledger's debit. With
            ' the filter on, deleting the selected rows removes only the rows the filter leaves visible.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & LstrwID & "").AutoFilter(Field:=7, Criteria1:="<>", Operator:=Excel.XlAutoFilterOperator.xlAnd)
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' Clears the filter so that the next recount and filter see every remaining row.
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData

            ''Delete <10000 Records
            Dim LastRowID As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & LastRowID & "").Select
            ' Field 6 is column F (Debit). A value of 9,999.50 is removed and 10,000 is kept.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & LastRowID & "").AutoFilter(Field:=6, Criteria1:="<10000", Operator:=Excel.XlAutoFilterOperator.xlAnd)
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData
        Catch ex As Exception

        End Try
        Try
            ' Runs only after both deletions, on the reduced sheet. Any error it raises is
            ' ignored.
            CheckRecordsAvailableOrNot()
        Catch ex As Exception

        End Try

        ''Sheet Name
        CashInHandPymtRctShtName = Globals.ThisAddIn.Application.ActiveSheet.Name

        ''end part for 10000>

    End Sub

End Class
