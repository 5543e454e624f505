' Adds parent and primary group columns, looked up from another sheet, to the ledger voucher sheet
' through Excel interop, working through Select and then Selection or ActiveCell. It relies on
' form-level state set elsewhere: ActShtName names the sheet to change, Deleted_ShtName names the
' lookup sheet, and LedgersCnt gives that sheet's last row. ActCnt is overwritten here with the
' used row count of the changed sheet. Formulas are written once in row 2, filled down, turned
' into values, and then unticked columns are removed.
Imports Microsoft.Office.Interop

Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Inserts the parent and primary group columns for the ledger in B and the ledger in original
    ''' column C, fills them from the lookup sheet, then keeps only the ticked ones. A failure while
    ''' filling them is reported and ends the procedure; each later stage has its own Try.
    ''' </summary>
    Private Sub AddingParentAndPrimaryGroup()
        Try
            Globals.ThisAddIn.Application.Sheets(ActShtName).Select()

            ' The used range's row count is taken as the last data row, which assumes the used
            ' range starts in row 1. It limits the fill-down for all four columns.
            ActCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

            'Adding four blank columns and Giving headers
            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()
            ' Inserting twice at C moves the original C to E, leaving C and D blank for the ledger
            ' in B.
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Select()
            ' After the first pair of inserts the original D sits at F, so two inserts here leave
            ' F and G blank beside the original C, now at E.
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

            Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "LN_Parent"
            Globals.ThisAddIn.Application.ActiveSheet.Range("D1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "LN_PrimaryGroup"
            Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CorrLN_Parent"
            Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CorrLN_PrimaryGroup"

            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
            ' RC[-1] in C and RC[-2] in D both point at B, and in F and G both point at E. The
            ' lookup table is columns 1 to 3 of rows 2 to LedgersCnt. Index 2 returns the parent
            ' and index 3 the primary group. Match type 0 requires an exact name, so an unmatched
            ' name yields #N/A.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & Deleted_ShtName & "!R2C1:R" & LedgersCnt & "C3,2,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & Deleted_ShtName & "!R2C1:R" & LedgersCnt & "C3,3,0)"

            Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & Deleted_ShtName & "!R2C1:R" & LedgersCnt & "C3,2,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & Deleted_ShtName & "!R2C1:R" & LedgersCnt & "C3,3,0)"


            '------- For Copying formula

            Globals.ThisAddIn.Application.ActiveSheet.Range("C2:D2").Select()

            Try
                ' When ActCnt is 1, Math.Max makes the target C2:D2, the same as the source. If
                ' Excel raises an error for that, the empty Catch leaves only the row-2 formulas.
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:D" & Math.Max(ActCnt, 2) & ""))
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2:D" & Math.Max(ActCnt, 2) & "").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
            ' Pasting values replaces the formulas with their results, so the columns stop
            ' depending on the lookup sheet. #N/A stays as an error value.
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False


            Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G2").Select()
            Try
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G" & Math.Max(ActCnt, 2) & ""))
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G" & Math.Max(ActCnt, 2) & "").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)


            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch ex As Exception
            ' Any failure while inserting or filling skips the alignment and pruning below,
            ' leaving all four inserted columns on the sheet.
            System.Windows.Forms.MessageBox.Show(ex.Message)
            Exit Sub

        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:D").Select()
            ' Alignment failures are ignored and do not stop the pruning.
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.Constants.xlLeft
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch ex As Exception

        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.Constants.xlLeft
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch ex As Exception

        End Try

        ' A failed delete jumps to the empty Catch and silently skips the checks still to come.
        Try

            ' A column stays if any of its three checkboxes is ticked. Columns go right to left
            ' (G, F, D, C) so each delete only shifts columns already checked. Deleting C first
            ' would shift D into C, and the later D:D delete would then remove the ledger column
            ' at E.
            If Chk_CLNPrimaryGroup.Checked = True Or Chk_CLN_PrimaryGrp_Ext.Checked = True Or Chk_CLN_PrimaryGrp_Mon.Checked = True Then
            Else
                Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Delete
            End If



            If Chk_CLNParent.Checked = True Or Chk_CLN_Parent_Ext.Checked = True Or Chk_CLN_Parent_Mon.Checked = True Then
            Else
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Delete
            End If

            If Chk_LNPrimaryGroup.Checked = True Or Chk_LNPrimaryGrp_Ext.Checked = True Or Chk_LNPrimaryGrp_Mon.Checked = True Then
            Else
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Delete
            End If

            If Chk_LNParent.Checked = True Or Chk_LNParent_Ext.Checked = True Or Chk_LNParent_Mon.Checked = True Then
            Else
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete
            End If
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

        Catch ex As Exception

        End Try

    End Sub


End Class
