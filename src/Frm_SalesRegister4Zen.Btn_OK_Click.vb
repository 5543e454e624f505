' Builds a sales register in the active Excel workbook when OK is clicked. SalesBasic adds the
' register sheet and Code4InventoryDetails adds a lookup sheet. The handler then fills register
' columns with lookups keyed on a joined text column, and deletes the lookup sheet at the end. It
' compares active sheet names to tell whether each helper added its sheet. The sheet names go into
' the shared fields SalesRegisterShtName and SalesRegisterColShtName. Alerts and screen updating
' stay off for the whole run and are turned back on at each exit.
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Partial Public Class Frm_SalesRegister4Zen
    Inherits System.Windows.Forms.Form

    Private Sub Btn_OK_Click(sender As System.Object, e As System.EventArgs) Handles Btn_OK.Click

        ' Alerts are off so the sheet deletion near the end runs without a confirmation prompt.
        ' Screen updating is off so the many Select calls do not redraw the window.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False


        ' SalesBasic adds the register sheet and leaves it active. When it stops or fails before
        ' that, the sheet that was active before is still active, and the run ends here.
        Dim StartShtName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
        Try
            SalesBasic()
        Catch ex As Exception
            ' A failure only closes the progress bar. The active-sheet check below then decides
            ' whether the run goes on.
            EndProgressBar()
        End Try
        SalesRegisterShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
        ' The normal restore at the end of the method is skipped on this path, so both settings
        ' are turned back on here.
        If SalesRegisterShtName = StartShtName Then
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End If
        ' This is the last row for every fill below, provided the used range starts at row 1. For
        ' example, a header plus 250 data rows gives 251, and the fills reach row 251.
        Dim RowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

        Try
            Code4InventoryDetails()
        Catch ex As Exception
            EndProgressBar()
        End Try
        ' The sheet left active by Code4InventoryDetails is the lookup source. Its name is placed
        ' unquoted into the formulas. When it stops before adding that sheet, the register is
        ' still active, and the run ends here, so the register is neither changed nor deleted.
        SalesRegisterColShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
        If SalesRegisterColShtName = SalesRegisterShtName Then
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End If

        ' This bounds the lookup table to rows 1 through RowColCount and columns 1 to 8 (A:H) in
        ' every VLOOKUP below.
        Dim RowColCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

        Try

            ' The lookup sheet is active at this point, so the register must be reselected before
            ' its columns are edited.
            Globals.ThisAddIn.Application.Sheets(SalesRegisterShtName).Select
            'F
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Select
                ' Inserts a blank helper column F and shifts the old F and everything after it one
                ' column right. The column letters used below refer to these shifted positions.
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight)
                Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select
                ' Joins E and D with " - " to form the lookup key. For example, D2 "X" and E2 "Y"
                ' give "Y - X".
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=CONCATENATE(RC[-1],"" - "",RC[-2])"
                Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select
                Try
                    ' If the fill fails, the formula stays only in F2, but the copy below still
                    ' runs.
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:F" & RowCount))
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("F2:F" & RowCount).Select
                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select
                ' F is frozen to values so the key text stays fixed before it is used by the
                ' lookups.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False
                Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select
            Catch ex As Exception
            End Try

            'J
            Globals.ThisAddIn.Application.ActiveSheet.Range("J2").Select
            ' RC[-4] from J is the helper column F. The lookup returns the 5th column of A:H on
            ' the lookup sheet, with an exact match (0).
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-4]," & SalesRegisterColShtName & "!R1C1:R" & RowColCount & "C8,5,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("J2").Select
            Try
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("J2:J" & RowCount))
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("J2:J" & RowCount).Select
            Globals.ThisAddIn.Application.Selection.Copy
            Globals.ThisAddIn.Application.ActiveSheet.Range("J2").Select
            ' J is pasted as values before F is deleted at the end. Otherwise these formulas,
            ' which point at F, would turn into #REF!.
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.ActiveSheet.Range("J2:J" & RowCount).Select
            ' With xlWhole, only cells whose entire value is 0 are blanked, such as a match whose
            ' source cell is empty. Values like 10 or 0.5 are left as they are.
            Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, _
                                                         MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

            'AI
            Globals.ThisAddIn.Application.ActiveSheet.Range("AI2").Select
            ' AI is column 35, so RC[-29] is column 6 (F). AJ with RC[-30] and AK with RC[-31]
            ' also resolve to F, and the three cells return lookup columns 2, 3 and 4.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-29]," & SalesRegisterColShtName & "!R1C1:R" & RowColCount & "C8,2,0)"
            'AJ
            Globals.ThisAddIn.Application.ActiveSheet.Range("AJ2").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-30]," & SalesRegisterColShtName & "!R1C1:R" & RowColCount & "C8,3,0)"
            'AK
            Globals.ThisAddIn.Application.ActiveSheet.Range("AK2").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-31]," & SalesRegisterColShtName & "!R1C1:R" & RowColCount & "C8,4,0)"

            ' All three formulas are filled down together as one block.
            Globals.ThisAddIn.Application.ActiveSheet.Range("AI2:AK2").Select
            Try
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("AI2:AK" & RowCount))
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("AI2:AK" & RowCount).Select
            Globals.ThisAddIn.Application.Selection.Copy
            Globals.ThisAddIn.Application.ActiveSheet.Range("AI2").Select
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.ActiveSheet.Range("AI2:AK" & RowCount).Select
            Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, _
                                                         MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

            Try
                ' Removing the helper column shifts everything after it one column left. The
                ' lookup written to J now sits in I, and the next column moves into J.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Delete
            Catch ex As Exception
            End Try


            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("J2").Select
                CObj(Globals.ThisAddIn.Application.ActiveCell).Formula2R1C1 = "=TEXTJOIN("""",TRUE,IF(ISERROR(MID(RC[-1],ROW(INDIRECT(""1:""&LEN(RC[-1]))),1)*1),MID(RC[-1],ROW(INDIRECT(""1:""&LEN(RC[-1]))),1),""""))"
                Try
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("J2:J" & RowCount))
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("J2:J" & RowCount).Select
                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("J2").Select
                ' After PasteSpecial, the pasted range J2:J{RowCount} stays selected, so the
                ' replacements below act only on that range.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False

                Try
                    ' Clears cells whose whole value is an error the formula can produce, such as
                    ' the result for an empty source cell.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="#REF!", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows,
                                                                    MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Catch ex As Exception
                End Try

                Try
                    Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows,
                                                                    MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Catch ex As Exception
                End Try

            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select

        Catch ex As Exception
        End Try

        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' All values taken from the lookup sheet were pasted as values earlier, so the sheet
            ' can be removed. Alerts are switched off again right before the delete.
            Globals.ThisAddIn.Application.Sheets(SalesRegisterColShtName).Delete
            Globals.ThisAddIn.Application.Sheets(SalesRegisterShtName).Select

            Try
                ' Clears whole-cell #DIV/0! values across columns A to AM of the data rows.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:AM" & RowCount).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="#DIV/0!", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows,
                                                                    MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select

        Catch ex As Exception
            ' On any failure, the register is reselected at A2 where possible.
            Try
                Globals.ThisAddIn.Application.Sheets(SalesRegisterShtName).Select
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
            Catch ex2 As Exception
            End Try
        End Try

        EndProgressBar()
        ' Closing the form does not stop this handler, so the lines after it still run and restore
        ' the Excel settings.
        Me.Close()

        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub

End Class
