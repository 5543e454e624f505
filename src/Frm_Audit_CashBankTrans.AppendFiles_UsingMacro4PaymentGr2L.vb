' Merges the payment sheets listed in Ary_PaymentAndReceiptShtNames into one new worksheet, tags
' each block of rows in column A with the name of the sheet it came from, and then keeps only the
' large payment rows. The routine drives Excel through the add-in's Application object by
' selecting sheets and ranges, so each Copy, Paste and formatting call acts on whatever the step
' before it left active. i_count carries the merged sheet's last row from one pasted block to the
' next and later bounds the fill-down of column A. Ary_SelectedCells collects the label cells so
' they can be shaded once the merge is done.
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports System.Math
Imports System.Text.RegularExpressions

Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The merge runs under one Try, and a failure there leaves the routine; column clean-up,
    ''' filtering and the record check then each run under their own Try, and the active sheet's
    ''' name is stored last.
    ''' </summary>
    Private Sub AppendFiles_UsingMacro4PaymentGr2L()
        Globals.ThisAddIn.Application.Sheets(Ary_PaymentAndReceiptShtNames(0).ToString()).Select()
        ' The first listed sheet is where the new sheet is placed, and it is the only sheet whose
        ' header row is copied.
        Dim OldSheetname As String = Globals.ThisAddIn.Application.ActiveSheet.Name
        ' Cleared so that only this run's label cells get shaded.
        Ary_SelectedCells.Clear()
        Dim i_count As Integer = 0
        Dim s_CurrentFileAddress As String
        Dim s_cuurentdata As String
        Try

            ' The second argument of Worksheets.Add is After, so the new sheet goes right after
            ' the first source sheet and becomes active, which the renaming below relies on.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(OldSheetname))


            Dim s_masterName As String = "CashPymtGr2Lakh"
            Dim s_defaultSheetName As String = GlobalVariable1.ListOfSheetNames(s_masterName)

            Globals.ThisAddIn.Application.ActiveSheet.name = s_defaultSheetName
            Globals.ThisAddIn.Application.Range("A1").Select()
            ' Column A holds the source-sheet labels, so the copied data starts at column B and A1
            ' needs its own header.
            Globals.ThisAddIn.Application.ActiveCell.formulaR1C1 = "CorrLedgerName"

            Dim GrLakh_Names As New ArrayList
            ' The "$" suffix is removed again inside the loop, and index 0 is the one sheet whose
            ' header row is kept.
            GrLakh_Names.Add(OldSheetname & "$") 'Insering Cash Book Sheet At Index=0
            For i_sheets = 0 To Ary_PaymentAndReceiptShtNames.Count - 1
                ' Index 0 was already added above as OldSheetname.
                If i_sheets = 0 Then Continue For
                GrLakh_Names.Add(Ary_PaymentAndReceiptShtNames(i_sheets).ToString)
            Next

            For col As Integer = 0 To GrLakh_Names.Count - 1
                s_CurrentFileAddress = GrLakh_Names(col).ToString
                s_CurrentFileAddress = s_CurrentFileAddress.Replace("$", "")

                Globals.ThisAddIn.Application.Sheets(s_CurrentFileAddress).Select()
                s_cuurentdata = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address

                Dim s_CurrentData() As String
                ' An address like "$A$1:$H$50" gives "H50" as the bottom-right corner. A
                ' single-cell used range has no colon, so its one cell is both corners.
                s_CurrentData = s_cuurentdata.Split(":")
                If s_CurrentData.Length = 1 Then s_CurrentData = New String() {s_cuurentdata, s_cuurentdata}
                s_CurrentData(1) = s_CurrentData(1).Replace("$", "")

                If col = 0 Then


                    ' The first sheet is copied from A1 so that its header becomes the merged
                    ' sheet's header row.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & s_CurrentData(1) & "").Select()


                Else
                    ' A later sheet whose used range ends above row 2 holds only a header, so it
                    ' is skipped with no paste and no label. Otherwise its header is left out by
                    ' copying from A2.
                    If Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Row + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count - 1 < 2 Then Continue For
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & s_CurrentData(1) & "").Select()
                End If
                Globals.ThisAddIn.Application.Selection.Copy()


                Globals.ThisAddIn.Application.Sheets(s_defaultSheetName).Select()

                ' Each block is pasted just below the previous one. For example, a first sheet of
                ' 10 rows lands in B1:B10 and sets i_count to 10, and a second sheet's rows,
                ' copied from its row 2, land from B11.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B" & i_count + 1 & "").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                Globals.ThisAddIn.Application.CutCopyMode = False

                ' The label goes in the first data row of the block: A2 for the first sheet,
                ' because its row 1 is the header, and A11 for the second block in the example
                ' above.
                If col = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & i_count + 2 & "").Select()
                    Ary_SelectedCells.Add("A" & i_count + 2 & "")
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & i_count + 1 & "").Select()
                    Ary_SelectedCells.Add("A" & i_count + 1 & "")
                End If


                Globals.ThisAddIn.Application.ActiveCell.formulaR1C1 = s_CurrentFileAddress


                ' The merged sheet's used range starts at row 1 because A1 was filled, so its row
                ' count equals its last used row.
                i_count = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count()

                Try
                    ' This returns to the source sheet and leaves its selection at A1; a failure
                    ' here is ignored.
                    Globals.ThisAddIn.Application.Sheets(s_CurrentFileAddress).Select()

                    Globals.ThisAddIn.Application.Cells(1, 1).Select() 'Select "A1" cell
                Catch ex As Exception
                End Try

            Next
            'Checking Any Balnk Columns And Handling
            Try
                Dim ColNameBlnk As String = Nothing
                Dim ColNameNon_BlankWithoutSpecialChar As String = Nothing
                Dim Row As Integer = 1
                Dim ColumnCount As Integer = i_count
                Dim UsedColumnCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                Dim OriginalCellFormat As String
                Dim startIndexForSearch As Integer

                ColNameBlnk = "CorrLedgerName"
                ColNameNon_BlankWithoutSpecialChar = Regex.Replace(ColNameBlnk, "[^A-Za-z0-9_]", "")
                Globals.ThisAddIn.Application.Worksheets(s_defaultSheetName).Select()
                ' Cells takes row, then column, so Row = 1 is column A. The range is A3 down to
                ' A{i_count}, with the first label at A2 above it.
                Dim rngLedgerNames As Excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(3, Row), Globals.ThisAddIn.Application.Cells(ColumnCount, Row))  'instead of Col Count 9
                rngLedgerNames.Select()
                OriginalCellFormat = Nothing
                OriginalCellFormat = Globals.ThisAddIn.Application.ActiveCell.NumberFormat

                Dim rngeName As String = Nothing
                Try
                    ' Cells whose value reads as empty are cleared, because VB treats Nothing as
                    ' equal to "". This lets SpecialCells below see them as true blanks.
                    For Each rng As Excel.Range In rngLedgerNames
                        rngeName = rng.Value

                        If rngeName = "" Then
                            rng.Clear()
                        End If
                    Next
                Catch ex As Exception

                End Try
                startIndexForSearch = 1
                rngLedgerNames.Select()
                Try
                    For Each rng As Excel.Range In rngLedgerNames
                        rngeName = rng.Value

                        If rngeName = "" Then

                            ' An address such as "$A$5" splits on "$" into "", "A" and "5", so
                            ' index 2 is the row of the first empty cell. If no cell is empty, the
                            ' search starts at row 1.
                            startIndexForSearch = Split(rng.Address, "$")(2)
                            Exit For
                        End If
                    Next
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.Worksheets(s_defaultSheetName).Select()
                Dim rngBlankCells As Excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(startIndexForSearch, Row), Globals.ThisAddIn.Application.Cells(ColumnCount, Row))
                rngBlankCells.Select()
                Try
                    ' Each blank cell gets a formula pointing at the cell above, so every label
                    ' repeats down its block. For example, with A2 = Sheet1, A11 = Sheet2 and
                    ' blanks between them, rows 3 to 10 read Sheet1 and rows 12 to 14 read Sheet2.
                    ' SpecialCells raises an error when there are no blanks, and the Catch then
                    ' skips the fill.
                    Globals.ThisAddIn.Application.Selection.SpecialCells(Excel.XlCellType.xlCellTypeBlanks).Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"

                    With rngBlankCells
                        ' This turns the formulas into fixed text, so later row deletions cannot
                        ' leave them pointing at removed cells.
                        .Value = .Value
                    End With

                    ' This restores the number format read from A3, the active cell after
                    ' rngLedgerNames was selected.
                    Globals.ThisAddIn.Application.Selection.NumberFormat = OriginalCellFormat
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                Catch ex As Exception

                End Try

            Catch ex As Exception

            End Try
            Try

                ' The format of B2 is copied onto the labels in A2:A{i_count}, and B1's format
                ' onto the A1 header below, so column A looks like the data beside it.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select
                Globals.ThisAddIn.Application.Selection.Copy

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & i_count).Select
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteFormats, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False


            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select
            Globals.ThisAddIn.Application.Selection.Copy

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteFormats, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Try
                'Handling Highlighting Cell  
                For Ctr As Integer = 0 To Ary_SelectedCells.Count - 1
                    Dim RgAddress As String = Ary_SelectedCells(Ctr).ToString
                    Globals.ThisAddIn.Application.ActiveSheet.Range(RgAddress & "").Select
                    ' This shades each label cell recorded during the merge.
                    With Globals.ThisAddIn.Application.Selection.Interior
                        .Pattern = Excel.Constants.xlSolid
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
            Globals.ThisAddIn.Application.Cells.EntireColumn.AutoFit
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

        Catch ex As Exception
            ' A failed merge skips all the filtering below and never sets
            ' CashInHandPymtRctShtName.
            Exit Sub
        End Try

        ' Each following step has its own Try. A merge that stopped early has ended the routine
        ' above, so these steps act on the merged sheet.
        Try
            ' The labels below the header are left-aligned, and an AutoFilter is then placed on
            ' the header row.
            Dim RwCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & RwCount & "").Select()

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
            Globals.ThisAddIn.Application.Selection.AutoFilter
        Catch ex As Exception

        End Try
        Try
            ' Alerts are switched off so that the column delete raises no prompt.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            'Deleting Unwanted Column as per request
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Delete
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Select
            Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                          SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
                          ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception

        End Try

        'Deleting Records(Rows) having Amount less than 2 Lakh
        Try
            Dim intRowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & intRowCount & "").Select()

            ' Field 7 of A:H is column G. Rows with a non-blank G are filtered, and with the
            ' filter on, deleting rows 2 to the last used row removes the visible ones.
            ' ShowAllData then clears the filter.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & intRowCount & "").AutoFilter(Field:=7, Criteria1:="<>", Operator:=Excel.XlAutoFilterOperator.xlAnd)
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData

            ' The row count is read again because the first deletion has shrunk the sheet.
            intRowCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & intRowCount & "").Select()

            ' Field 6 is column F, so rows below 200000 are removed. For example, a row with
            ' 150000 goes and one with 250000 stays.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & intRowCount & "").AutoFilter(Field:=6, Criteria1:="<200000", Operator:=Excel.XlAutoFilterOperator.xlAnd)
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData
        Catch ex As Exception

        End Try

        Try
            CheckRecordsAvailableOrNot()
        Catch ex As Exception

        End Try

        ' This stores whichever sheet is active once CheckRecordsAvailableOrNot has run.
        CashInHandPymtRctShtName = Globals.ThisAddIn.Application.ActiveSheet.Name


    End Sub

End Class
