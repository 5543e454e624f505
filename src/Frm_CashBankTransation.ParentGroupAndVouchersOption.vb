' Reshapes the active worksheet of the add-in's Excel application and keeps this form's option
' checkboxes consistent with the chosen report mode. Delete_EmptyColumns removes columns whose
' header cell is blank, and EmpRow removes rows with no filled cell. AddParentAndPrimaryGroup
' writes Parent and PrimaryGroup into G:H by looking up column B in the sheet named by
' Deleted_ShtName1, then freezes the results to values and formats the sheet. All helpers act on
' ActiveSheet, so the target sheet must be active, and Deleted_ShtName1 and LedgersCnt must be set
' before the lookup runs.
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_CashBankTransation
    Inherits System.Windows.Forms.Form

#Region "Functional Function"

    '*******************************************************************
    'Comment   :   Delete the Empty Columns
    'Created   :   26 Oct 2016
    '*******************************************************************
    Private Sub Delete_EmptyColumns()
        ' Alerts and screen updating are switched off here and not switched back on within this
        ' method.
        With Globals.ThisAddIn.Application
            .DisplayAlerts = False
            .ScreenUpdating = False
            Dim LastCol As Integer
            LastCol = .ActiveSheet.UsedRange.Columns.count
            ' Works from the last column back to the first, so deleting a column never shifts an
            ' unchecked column into an index already passed: with 5 columns and column 3 deleted,
            ' the old columns 4 and 5 were already checked.
            For KK = LastCol To 1 Step -1
                ' Only the header cell in row 1 decides; a column with data below a blank header
                ' is still deleted.
                If .ActiveSheet.Cells(1, KK).Value = "" Then
                    .ActiveSheet.Cells(1, KK).EntireColumn.Delete()
                End If
                .ActiveSheet.Range("A1").Select()
            Next
        End With
    End Sub

    Private Sub AddParentAndPrimaryGroup()
        With Globals.ThisAddIn.Application
            Dim LastRow As Integer
            ' The used range's row count serves as the last row, which matches the real last row
            ' only when the used range begins in row 1.
            LastRow = .ActiveSheet.UsedRange.Rows.Count

            .ActiveSheet.Range("G1").Select()
            .ActiveCell.FormulaR1C1 = "Parent"

            .ActiveSheet.Range("H1").Select()
            .ActiveCell.FormulaR1C1 = "PrimaryGroup"

            '===============================================================
            'AUTO FILL COLUMNS G:H TO END 
            '===============================================================
            .ActiveSheet.Range("G2").Select()
            ' From column G, RC[-5] is column B of the same row; the table spans columns 1 to 3
            ' from row 2 to row LedgersCnt, index 2 returns its second column and 0 asks for an
            ' exact match, so G5 looks up B5.
            .ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-5]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"

            .ActiveSheet.Range("H2").Select()
            ' From column H, RC[-6] is also column B, and index 3 returns the table's third
            ' column.
            .ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-6]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"

            .ActiveSheet.Range("G2:H2").Select()
            ' AutoFill copies both relative formulas down to LastRow, so each row looks up its own
            ' column B value.
            .Selection.AutoFill(Destination:=.ActiveSheet.Range("G2:H" & LastRow))

            '===============================================================
            'COPY COLUMNS G:H AND PASTE SPECIAL VALUES ONLY
            '===============================================================
            .ActiveSheet.Range("G2:H" & LastRow).Select()
            ' Pasting values over the same range replaces the formulas with their results, so G:H
            ' no longer depend on the lookup sheet.
            .Selection.Copy()
            .ActiveSheet.Range("G2").Select()
            .Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, _
                         SkipBlanks:=False, Transpose:=False)

            '===============================================================
            'Apply AutoFit to Entire Column
            '===============================================================
            .CutCopyMode = False
            .ActiveSheet.Cells.Select()
            .ActiveSheet.Cells.EntireColumn.AutoFit()

            '===============================================================
            'TEXT ALIGN TO LEFT FOR SPECIFIC COLUMN RANGE & CELL STYLE SELECTION TO NORMAL
            '===============================================================
            .ActiveSheet.Columns("G:H").Select()
            With .Selection
                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
                .MergeCells = False
            End With

            '===============================================================
            'DATA ALIGN TO CENTER & TITLE PART ONLY
            '===============================================================
            .ActiveSheet.Range("A1").Select()
            ' Extends the selection from A1 rightward to the last filled cell before the first
            ' blank header, so only the contiguous header row is centred.
            .ActiveSheet.Range(.Selection, .Selection.End(XlDirection.xlToRight)).Select()
            With .Selection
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

            ' Any error raised by the replace is swallowed, so the method still reaches the final
            ' A1 selection.
            Try
                .DisplayAlerts = False

                '===============================================================
                'REMOVE #N/A FOR PARENT AND PRIMARY GROUP
                '===============================================================
                .ActiveSheet.Columns("G:H").Select()
                ' Names not found by the VLOOKUP leave #N/A; a whole-cell match blanks just those
                ' cells and leaves other text alone.
                .Selection.Replace(What:="#N/A", Replacement:="", LookAt:=XlLookAt.xlWhole, _
                             SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                             ReplaceFormat:=False)
                .ActiveSheet.Range("A2").Select()
            Catch ex As Exception

            End Try
            .ActiveSheet.Range("A1").Select()
        End With

    End Sub
    Private Sub EmpRow()
        Try
            Dim irow1 As Long
            Dim LRow111 As Long
            With Globals.ThisAddIn.Application
                ' Last used row is the first used row plus the row count minus one: a used range
                ' starting at row 3 with 10 rows ends at row 12.
                irow1 = .ActiveSheet.usedrange.row + .ActiveSheet.usedrange.rows.count - 1
                ' Going bottom-up means a deleted row never pulls an unchecked row into a position
                ' already passed.
                For LRow111 = irow1 To 1 Step -1
                    ' CountA of zero means the row has no non-empty cell at all.
                    If .WorksheetFunction.CountA(.ActiveSheet.rows(LRow111)) = 0 Then
                        .ActiveSheet.rows(LRow111).entirerow.delete()
                    End If
                Next
                .DisplayAlerts = False
                GlobalVariable1.EndPrb()
            End With
            Exit Sub
        Catch ex As Exception
            ' GlobalVariable1.EndPrb is called on the error path as well, so it runs whether or
            ' not the deletion loop fails.
            GlobalVariable1.EndPrb()
        End Try
    End Sub
#End Region

#Region "Event"
    ''' <summary>
    ''' Runs both when Rb_Vouchers becomes checked and when it becomes unchecked; in the second case
    ''' the Rb_Ledgers branch applies, and if neither button is checked nothing changes.
    ''' </summary>
    Private Sub Rb_Vouchers_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_Vouchers.CheckedChanged
        If Rb_Vouchers.Checked = True Then
            ' Each transaction type has its own set of checkboxes, so the inner branch picks which
            ' set to reset.
            If Rb_CashBankTransactions.Checked = True Then
                Chk_ShowNarrations.Enabled = True
                Chk_PartyLedName.Enabled = True
                Chk_CashAndBank_TL.Enabled = True
                Chk_Columnar.Enabled = True
                Chk_TransType.Enabled = True
                Chk_Details_Summary.Enabled = True
                ' Voucher mode enables the detail options and clears the Parent and PrimaryGroup
                ' flags that ledger mode forces on.
                Chk_BBOBCB.Checked = False
                Grp_OBCB.Enabled = True
                Chk_Trans_Parent.Checked = False
                Chk_Trans_PriGrp.Checked = False
            ElseIf Rb_BankTransactions.Checked = True Then
                Chk_Narration_BT.Enabled = True
                Chk_PartyName_BT.Enabled = True
                Chk_TransType_BT.Enabled = True
                Chk_Columnar1.Enabled = True
                Chk_Bank_TL.Enabled = True
                Chk_SeperateWorkSheet.Checked = False
                Chk_OBCB_BT.Enabled = True
                Grp_OBCB_BT.Enabled = True
                Chk_Parent_BT.Checked = False
                Chk_PrimaryGrp_BT.Checked = False
                ' Chk_Columnar1 and Chk_OBCB_BT are re-enabled but also unchecked, so the user
                ' starts from a cleared state.
                Chk_Columnar1.Checked = False
                Chk_OBCB_BT.Checked = False
            ElseIf Rb_CashTransactions.Checked = True Then
                Chk_PartyName_CT.Enabled = True
                Chk_Narration_CT.Enabled = True
                Chk_TransType_CT.Enabled = True
                Chk_Columnar2.Enabled = True
                Chk_Cash_TL.Enabled = True
                Chk_SeparateWorksheet.Checked = False
                Chk_CBOBCB.Enabled = True
                Grp_OBCB_CT.Enabled = True
                Chk_Parent_CT.Checked = False
                Chk_PrimaryGrp_CT.Checked = False
                Chk_Columnar2.Checked = False
                Chk_CBOBCB.Checked = False
            End If
        ElseIf Rb_Ledgers.Checked = True Then
            ' Ledger mode disables and clears each detail option, so no stale tick from voucher
            ' mode carries over.
            If Rb_CashBankTransactions.Checked = True Then
                Chk_ShowNarrations.Enabled = False
                Chk_PartyLedName.Enabled = False
                Chk_CashAndBank_TL.Enabled = False
                Chk_Columnar.Enabled = False
                Chk_TransType.Enabled = False
                Chk_Details_Summary.Enabled = False
                ' Chk_BBOBCB is forced on while Grp_OBCB is disabled, so the user cannot change it
                ' in ledger mode.
                Chk_BBOBCB.Checked = True
                Grp_OBCB.Enabled = False
                Chk_ShowNarrations.Checked = False
                Chk_PartyLedName.Checked = False
                Chk_CashAndBank_TL.Checked = False
                Chk_Columnar.Checked = False
                Chk_TransType.Checked = False
                Chk_Details_Summary.Checked = False
                ' Parent and PrimaryGroup are always ticked in ledger mode, with no way to clear
                ' them while detail options are disabled.
                Chk_Trans_Parent.Checked = True
                Chk_Trans_PriGrp.Checked = True
            ElseIf Rb_BankTransactions.Checked = True Then
                Chk_Narration_BT.Enabled = False
                Chk_PartyName_BT.Enabled = False
                Chk_Parent_BT.Checked = True
                Chk_PrimaryGrp_BT.Checked = True
                Chk_TransType_BT.Enabled = False
                Chk_Columnar1.Enabled = False
                Chk_Bank_TL.Enabled = False
                ' Separate worksheet and opening/closing options are forced on and their group
                ' disabled, mirroring the combined cash and bank case.
                Chk_SeperateWorkSheet.Checked = True
                Chk_OBCB_BT.Checked = True
                Grp_OBCB_BT.Enabled = False
                Chk_Narration_BT.Checked = False
                Chk_PartyName_BT.Checked = False
                Chk_TransType_BT.Checked = False
                Chk_Columnar1.Checked = False
                Chk_Bank_TL.Checked = False
            ElseIf Rb_CashTransactions.Checked = True Then
                Chk_PartyName_CT.Enabled = False
                Chk_Narration_CT.Enabled = False
                Chk_Parent_CT.Checked = True
                Chk_PrimaryGrp_CT.Checked = True
                Chk_TransType_CT.Enabled = False
                Chk_Columnar2.Enabled = False
                Chk_Cash_TL.Enabled = False
                ' Same forced settings as the bank case, applied to the cash-only checkboxes.
                Chk_SeparateWorksheet.Checked = True
                Chk_CBOBCB.Checked = True
                Grp_OBCB_CT.Enabled = False
                Chk_PartyName_CT.Checked = False
                Chk_Narration_CT.Checked = False
                Chk_TransType_CT.Checked = False
                Chk_Columnar2.Checked = False
                Chk_Cash_TL.Checked = False
            End If
        End If
    End Sub
#End Region

End Class
