Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_CashBankTransation
    Inherits Form
    ''' <summary>
    ''' Adds Parent and PrimaryGroup columns to the trend sheet by looking each column A value up in
    ''' the ledger list sheet built by LedgersList. It then deletes either column whose status flag
    ''' is not the string "True".
    ''' </summary>
    Private Sub Add_ParentAndPrimaryGroup()
        Dim r As Integer
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Call LedgersList()
        Try
            Globals.ThisAddIn.Application.Sheets(TrendLine_SheetName).Select()
            ' The row count is read before the column inserts, which do not change it, and it
            ' later sets the last row the formulas fill down to.
            r = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
            ' Inserting twice at B pushes the old column B two places right, leaving B and C empty
            ' for the new fields while column A stays as the lookup key.
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            '*******************************New Col
            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
            Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
            ' Both lookups key on column A (RC[-1] from B, RC[-2] from C) and search columns 1 to
            ' 3 of rows 2 to RCnt on the ledger list sheet, returning column 2 for Parent and
            ' column 3 for PrimaryGroup; match type 0 requires an exact match, so unknown ledgers
            ' give #N/A.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & LedgersListName & "!R2C1:R" & RCnt & "C3,2,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & LedgersListName & "!R2C1:R" & RCnt & "C3,3,0)"

            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
            ' Any AutoFill failure is ignored, so only row 2 may hold formulas.
            Try
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & r & ""))
            Catch ex As Exception

            End Try

            ' Formulas are replaced by their values before the ledger list sheet is deleted, so
            ' the results survive its removal instead of turning into reference errors.
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & r & "").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False _
        , Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False


            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.DisplayAlerts = False

            ' DisplayAlerts is off, so Excel deletes the helper sheet without asking for
            ' confirmation.
            Globals.ThisAddIn.Application.Sheets(LedgersListName).Delete()
            Globals.ThisAddIn.Application.Sheets(TrendLine_SheetName).Select()
        Catch ex As Exception
            ' On any failure the helper sheet is still removed and the trend sheet reselected,
            ' each in its own Try so one failing step does not skip the other.
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Try
                Globals.ThisAddIn.Application.Sheets(LedgersListName).Delete()
            Catch
            End Try
            Try
                Globals.ThisAddIn.Application.Sheets(TrendLine_SheetName).Select()
            Catch
            End Try
        End Try

        Try
            ' The flag is compared as text, and only the exact string "True" keeps the column.
            If DB_Trendline_PrimaryGroupStatus = "True" Then
            Else
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                ' Find does a whole-cell, case-insensitive search of the header row; if the header
                ' is absent, Find returns Nothing, the Select call throws, and the catch leaves
                ' the sheet as it is.
                Globals.ThisAddIn.Application.Selection.Find(What:="PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, _
                             LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False _
        , SearchFormat:=False).Select()

                ' The found cell's address is passed through REMOVEALPHA and the result is used as
                ' both ends of the column range to delete.
                Dim tmpField As String = Globals.ThisAddIn.Application.Selection.Address
                tmpField = REMOVEALPHA(tmpField)
                Globals.ThisAddIn.Application.ActiveSheet.Columns("" & tmpField & ":" & tmpField & "").Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            End If
        Catch ex As Exception

        End Try

        Try
            If DB_Trendline_ParentStatus = "True" Then
            Else
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                ' With xlWhole, "Parent" cannot match the "PrimaryGroup" header, so the two
                ' searches never pick the same column.
                Globals.ThisAddIn.Application.Selection.Find(What:="Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, _
                             LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False _
        , SearchFormat:=False).Select()
                Dim tmpField As String = Globals.ThisAddIn.Application.Selection.Address
                tmpField = REMOVEALPHA(tmpField)
                Globals.ThisAddIn.Application.ActiveSheet.Columns("" & tmpField & ":" & tmpField & "").Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Writes one signed amount per data row into a new last column, built from the selected debit
    ''' and credit columns, then saves the workbook and closes the form.
    ''' </summary>
    Private Sub Combine_Columns()
        If DB_Trendline2 = DB_Trendline3 Then
            EndPrb()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
            MessageBox.Show("Both the Selected Debit and Credit column is Same", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Else
            ' MinusCol and OtherCol are worked out from the value column holds on entry, before
            ' the used-range count below replaces it.
            If DB_Trendline4 = "Debit" Then
                MinusCol = column - 1
            ElseIf DB_Trendline4 = "Credit" Then
                MinusCol = column
            End If
            If MinusCol = column Then
                OtherCol = column - 1
            Else
                OtherCol = column
            End If

            row = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
            column = Globals.ThisAddIn.Application.ActiveSheet.usedrange.columns.count
            Try
                ' The header from CheckListOfFieldName goes one column past the used range, and
                ' totalCol is reread so it points at that new column.
                FldName = CheckListOfFieldName("DR_CR")
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, column + 1).value = FldName
                totalCol = Globals.ThisAddIn.Application.ActiveSheet.usedrange.columns.count()

                debitCol = DB_Trendline2
                creditCol = DB_Trendline3

                ' Header matching ignores case and stops at the first match, so a duplicated
                ' header resolves to its leftmost column.
                For i = 1 To column

                    If LCase(CStr(Globals.ThisAddIn.Application.ActiveSheet.cells(1, i).value)) = LCase(debitCol) Then
                        d_n = i

                        Exit For
                    Else

                    End If
                Next

                For c = 1 To column

                    If LCase(CStr(Globals.ThisAddIn.Application.ActiveSheet.cells(1, c).value)) = LCase(creditCol) Then
                        c_n = c
                        Exit For
                    Else

                    End If
                Next


                For k = 2 To row
                    ' A blank cell converts to 0, but non-numeric text throws here, outside the
                    ' per-row Try, so the outer catch ends the loop and skips the save.
                    Dim baldr As Double = Globals.ThisAddIn.Application.Cells(k, d_n).value
                    Dim balcr As Double = Globals.ThisAddIn.Application.Cells(k, c_n).value
                    Try
                        ' In Debit mode a lone debit is negated and a lone credit is kept; for
                        ' example, debit 0 and credit 200 gives 200.
                        If DB_Trendline4 = "Debit" Then
                            ' Both sides nonzero: for example, debit 500 and credit 200 gives -300.
                            If (baldr <> 0 And balcr <> 0) Then
                                Dim tBal As Double
                                tBal = balcr - baldr
                                Globals.ThisAddIn.Application.Cells(k, totalCol).value = tBal
                            ElseIf (baldr = 0) Then
                                Globals.ThisAddIn.Application.Cells(k, totalCol).value = balcr
                            Else
                                If (baldr < 0) Then
                                    Globals.ThisAddIn.Application.Cells(k, totalCol).value = baldr
                                Else
                                    ' A positive debit is written as text with a leading minus,
                                    ' for example debit 150 and credit 0 writes "-150"; a debit
                                    ' that is already negative is written unchanged.
                                    Globals.ThisAddIn.Application.Cells(k, totalCol).value = "-" & baldr
                                End If
                            End If

                        ElseIf DB_Trendline4 = "Credit" Then
                            If (balcr <> 0 And baldr <> 0) Then
                                Dim tBal As Double
                                tBal = baldr - balcr
                                Globals.ThisAddIn.Application.Cells(k, totalCol).value = tBal
                            ElseIf (balcr = 0) Then
                                Globals.ThisAddIn.Application.Cells(k, totalCol).value = baldr
                            Else
                                If (balcr < 0) Then
                                    Globals.ThisAddIn.Application.Cells(k, totalCol).value = balcr
                                Else
                                    ' A positive lone credit is written as text with a leading
                                    ' minus, for example "-80" for a credit of 80.
                                    Globals.ThisAddIn.Application.Cells(k, totalCol).value = "-" & balcr
                                End If
                            End If
                        Else
                        End If
                    Catch ex As Exception
                    End Try
                Next
                ' Saving and closing happen only when the loop finishes without an uncaught error;
                ' the Close call after the outer Try runs in both cases.
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Me.Close()
            Catch ex As Exception

            End Try

            Me.Close()
        End If

    End Sub
End Class
