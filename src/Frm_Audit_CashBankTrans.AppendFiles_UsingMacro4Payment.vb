' Merges the worksheets listed in Ary_PaymentAndReceiptShtNames into one new sheet, placed after
' the first of them and named by ListOfSheetNames("CashPymtGr10000"). Each source block is pasted
' from column B down. The block's sheet name goes in column A and is filled down, so every row
' carries its source sheet. The method then copies formats and highlights the name cells recorded
' in Ary_SelectedCells. It deletes a column, strips hyphens, and removes rows with a value in
' column F, then rows whose column G is below 10000. Every step works on Excel's current selection
' and active sheet, so each depends on what the step before it selected, and failures in most
' stages are swallowed.
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Microsoft.VisualBasic.Logging
Imports Microsoft.Win32
Imports Microsoft.Win32.TaskScheduler
Imports Mixpanel
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Data.OleDb
Imports System.Net.Mail
Imports System.Text.RegularExpressions
Imports System.Windows
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Xml
Imports PRISAREX_GRD
Imports PRISAREX_PF
Imports WinForms = System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Imports System.Data.OleDb.OleDbCommand

Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    Private Sub AppendFiles_UsingMacro4Payment()
        ' The first listed sheet is the source whose header row heads the merged sheet, and the
        ' new sheet is inserted right after it.
        Globals.ThisAddIn.Application.Sheets(Ary_PaymentAndReceiptShtNames(0).ToString).Select()
        Dim sourceSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Name

        Ary_SelectedCells.Clear()
        Try
            ' The second argument of Worksheets.Add is After; the added sheet becomes the active
            ' sheet, which is why the next lines rename and write to ActiveSheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(sourceSheet), Type.Missing, Type.Missing)
            Dim VchType As String = "CashPymtGr10000"
            Dim targetSheet As String = ListOfSheetNames(VchType)
            Globals.ThisAddIn.Application.ActiveSheet.name = targetSheet

            Globals.ThisAddIn.Application.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CorrLedgerName"

            Dim temp As Integer
            Dim An_ReversalAry As New ArrayList
            ' The "$" appended here is stripped at the top of the loop, so every entry is looked
            ' up by its bare sheet name.
            An_ReversalAry.Add(sourceSheet & "$")
            For ii = 0 To Ary_PaymentAndReceiptShtNames.Count - 1
                If ii = 0 Then
                    Continue For
                End If
                An_ReversalAry.Add(Ary_PaymentAndReceiptShtNames(ii).ToString)
            Next

            temp = 0
            ' temp always holds the last filled row of the merged sheet, so each block is pasted
            ' at row temp + 1. For example, a first sheet with a header and 10 rows fills B1:B11
            ' and sets temp to 11; a second sheet's 5 data rows then go to B12:B16.
            For ik = 0 To An_ReversalAry.Count - 1
                Dim Curr_wsName As String = An_ReversalAry(ik).ToString

                Curr_wsName = Curr_wsName.Replace("$", "")
                Globals.ThisAddIn.Application.Sheets(Curr_wsName).Select()
                ' Takes the bottom-right corner of the used range, such as "$H$50" becoming "H50".
                ' A one-cell used range has no ":" part, so its one cell is both corners.
                Dim LastCellAddress As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Dim AddressSplitText() As String = LastCellAddress.Split(":")
                If AddressSplitText.Length = 1 Then AddressSplitText = New String() {LastCellAddress, LastCellAddress}
                AddressSplitText(1) = AddressSplitText(1).Replace("$", "")

                ' Only the first sheet is copied with its header row; later sheets start at row 2
                ' so their headers are not repeated.
                If ik = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & AddressSplitText(1) & "").Select()
                Else
                    ' Row plus row count minus one is the last used row; a sheet whose last used
                    ' row is below 2 has no data rows and is skipped without a label.
                    If Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Row + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count - 1 < 2 Then Continue For
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & AddressSplitText(1) & "").Select()
                End If

                Globals.ThisAddIn.Application.Selection.Copy()

                Globals.ThisAddIn.Application.Sheets(targetSheet).Select()

                Globals.ThisAddIn.Application.ActiveSheet.Range("B" & (temp + 1) & "").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()

                Globals.ThisAddIn.Application.CutCopyMode = False

                ' The first block's row 1 is the header, so its label goes one row lower, in A2;
                ' later blocks are labelled on their first pasted row.
                If ik = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & (temp + 2) & "").Select()
                    Ary_SelectedCells.Add("A" & (temp + 2) & "")
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & (temp + 1) & "").Select()
                    Ary_SelectedCells.Add("A" & (temp + 1) & "")
                End If

                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = Curr_wsName

                ' Because A1 was filled, the used range starts at row 1 and its row count equals
                ' the last used row.
                temp = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                Try
                    ' Errors while returning to the source sheet are ignored so the merge goes on.
                    Globals.ThisAddIn.Application.Sheets(Curr_wsName).Select()
                    Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Catch ex As Exception

                End Try
            Next

            '******Fill Last Row Data(Start)******
            Try

                Dim CrName_ColIndex As Integer = 1
                Dim Row_Cnt As Integer = temp
                Dim LstClm_Index As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

                Dim SearchString, ColName As String
                SearchString = Nothing
                ColName = Nothing

                SearchString = "CorrLedgerName"
                ColName = Regex.Replace(SearchString, "[^A-Za-z0-9_]", "")

                Dim ColTempCellValue As String = Nothing

                '1] Set Formula From the Up Cell.[Select Column.]

                Dim Sheet_Vch_TYPE As Object = Globals.ThisAddIn.Application.Worksheets(targetSheet).Select()
                ' Column A from row 3 to temp is the area below the first label in A2, where the
                ' labels of later blocks sit among blank cells.
                With Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(CrName_ColIndex + 2, CrName_ColIndex), Globals.ThisAddIn.Application.Cells(temp, CrName_ColIndex))
                    Sheet_Vch_TYPE = Nothing
                    .Select()

                    '1] Get Column Number-Format. Save the Current Selected Cell NumberFormat of ColName Column
                    Dim ColNumFormat As String = Nothing
                    ' After .Select the active cell is A3, so this is the format later given to
                    ' the filled cells.
                    ColNumFormat = Globals.ThisAddIn.Application.ActiveCell.NumberFormat

                    '2] GetSelected Column Empty Cell and Fill:[Start]
                    Try
                        ' Cells whose value reads as an empty string are fully cleared so that
                        ' SpecialCells below treats them as blanks.
                        For Each cl As Excel.Range In .Cells
                            ColTempCellValue = cl.Value
                            If ColTempCellValue = "" Then
                                cl.Clear()

                            End If
                        Next
                    Catch ex As Exception

                    End Try

                    '[Added to deal with Data added from Row 0.]
                    Dim CorrName_Row_Index As Integer = 1
                    .Select()
                    Try
                        For Each cl As Excel.Range In .Cells
                            ColTempCellValue = cl.Value
                            If ColTempCellValue = "" Then

                                ' An A1 address such as "$A$5" splits on "$" into "", "A" and "5",
                                ' so element 2 is the row number. This loop finds the first blank
                                ' row, and it stays at 1 if none is found.
                                CorrName_Row_Index = Split(cl.Address(, , Excel.XlReferenceStyle.xlA1), "$")(2)
                                Exit For
                            End If
                        Next
                    Catch ex As Exception

                    End Try

                    '3] Get Selected Cell Number Format: [Dr Cash Association Changes.[Check Cash-Association for Description.]]
                    Sheet_Vch_TYPE = Globals.ThisAddIn.Application.Worksheets(targetSheet).Select()
                    ' For example, labels in A2 and A12 with blanks in A3:A11 and A13:A16 make
                    ' this range A3:A16.
                    With Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(CorrName_Row_Index, CrName_ColIndex), Globals.ThisAddIn.Application.Cells(Row_Cnt, CrName_ColIndex))
                        .Select()

                        '1] Fill the Corr Name from Vch name to Correname blank cell.
                        .SpecialCells(Excel.XlCellType.xlCellTypeBlanks).Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        ' Each blank takes the value of the cell above. Runs of blanks chain back
                        ' to the nearest label, so A3:A11 show the label from A2 and A13:A16 show
                        ' the one from A12.
                        Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C" 'Write the formula from the default Cell.
                        ' Writing the values back over the whole range turns the formulas into
                        ' fixed text, so the labels survive later row deletes and column moves.
                        .Value = .Value
                        Globals.ThisAddIn.Application.Selection.NumberFormat = ColNumFormat
                        Globals.ThisAddIn.Application.Cells(1, 1).Select()
                    End With
                    '2] GetSelected Column Empty Cell and Fill:[End]

                End With

            Catch ex As Exception

            End Try
            '******Fill Last Row Data(End)******

            '******Rearrange The Column(Start)******
            'for corr ledger name column movement
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                ' The formats of the first copied data cell are applied to the whole label column,
                ' so it matches the data beside it.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2" & ":" & "A" & temp).Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteFormats, Operation:=Excel.Constants.xlNone, SkipBlanks:=False,
                                       Transpose:=False)

                Globals.ThisAddIn.Application.CutCopyMode = False
            Catch ex As Exception

            End Try
            'vch type column movement
            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' The header cell A1 is given the same formatting as the pasted header in B1.
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteFormats, Operation:=Excel.Constants.xlNone, SkipBlanks:=False,
                                       Transpose:=False)

            Try
                ' Each recorded label cell gets a solid fill of theme Accent 1, lightened by the
                ' tint value, marking where a source block begins.
                For i = 0 To Ary_SelectedCells.Count - 1
                    Dim curr_cellname As String = Ary_SelectedCells.Item(i).ToString
                    Globals.ThisAddIn.Application.ActiveSheet.Range("" & curr_cellname & "").Select()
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
            ' Selecting every cell before AutoFit sizes all columns to their merged content.
            Globals.ThisAddIn.Application.Cells.EntireColumn.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
            ' A failure anywhere in the merge ends the method here, skipping the formatting,
            ' filtering and the sheet name recorded at the end.
            Exit Sub
        End Try

        Try
            'Formatting Codes 
            Dim rowcount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2" & ":" & "A" & rowcount).Select() 'Deals with Sheet_Vch_TYPE Having '1' Row.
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

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Applied to this newly added sheet, AutoFilter switches on filter arrows for the data
            ' region around A1.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try

        Try
            ' Alerts are turned off so Excel raises no prompts during the deletes and replacements
            ' that follow.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' Because the source columns start in column B, column H holds the seventh copied
            ' column. After the delete, the next column shifts into H, and that column is the one
            ' selected on the next line.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Delete()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Select()
            With Globals.ThisAddIn.Application.Selection
                ' With LookAt set to part, every "-" inside a cell is removed, so "12-34" becomes
                ' "1234".
                .Replace(What:="-", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                           SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
                           ReplaceFormat:=False)
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception

        End Try

        Try
            Dim rowcount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & rowcount & "").Select()
            ' Range A:H makes field 6 column F (Debit): a cash payment is the cash ledger's credit.
            ' The rows the filter shows are deleted, so only rows with a blank column F remain.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & rowcount & "").AutoFilter(Field:=6, Criteria1:="<>",
                                                                          Operator:=Excel.XlAutoFilterOperator.xlAnd)
            ' With the filter on, deleting the selected rows removes only the rows the filter
            ' shows; hidden rows stay.
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' ShowAllData clears the criteria so the second filter starts from all remaining rows.
            ' If no filter is active it raises an error, and the Catch swallows it.
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
            rowcount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & rowcount & "").Select()
            ' Row count is read again because the previous delete shortened the sheet. Field 7 is
            ' column G (Credit): 9,999.99 is removed and 10,000 is kept.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & rowcount & "").AutoFilter(Field:=7, Criteria1:="<10000",
                                                                              Operator:=Excel.XlAutoFilterOperator.xlAnd)

            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
        Catch ex As Exception

        End Try
        '******Rearrange The Column(End)******


        Try
            ' Errors raised by this check are ignored so the sheet name below is still stored.
            CheckRecordsAvailableOrNot()
        Catch ex As Exception

        End Try

        ' The merged sheet is normally the active sheet here, but the name stored is whatever
        ' sheet is active after the check returns.
        CashInHandPymtRctShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
    End Sub
End Class
