' Keeps groups of paired checkboxes consistent and adds looked-up parent and primary-group columns
' to a worksheet through the add-in's Excel application object. Each CheckedChanged handler
' enables its dependent checkbox only while its own box is checked, then re-tests all twenty
' listed boxes to decide whether Chk_SelectAll4Vchrs may be used. AddingParentAndPrimaryGroup
' activates the sheet named by GlobalVariable1.ActShtName, inserts four columns, and fills them
' with VLOOKUP formulas against the sheet named in Deleted_ShtName1. It then converts those
' formulas to values and left-aligns the new columns. It shares ActCnt, LedgersCnt and
' Deleted_ShtName1 with the rest of the class and works through Excel's selection, so each step
' selects its range before acting on it.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Unchecking also clears the dependent voucher box as well as disabling it, so a disabled box
    ''' never keeps a stale selection.
    ''' </summary>
    Private Sub Chk_PrepaidExpensesWithCrBal_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_PrepaidExpensesWithCrBal.CheckedChanged
        If Chk_PrepaidExpensesWithCrBal.Checked = True Then
            Chk_PrepaidExpensesWithCrBalVch.Enabled = True
        Else
            Chk_PrepaidExpensesWithCrBalVch.Enabled = False
            Chk_PrepaidExpensesWithCrBalVch.Checked = False
        End If

        ' The select-all box is enabled only when every one of the twenty boxes is checked.
        ' Otherwise it is unchecked before being disabled, so it can never stay checked while
        ' unavailable. The same list appears in all four handlers here, so adding or removing a
        ' box means editing each copy.
        If Chk_FixedAssetsCrBal.Checked = True And Chk_InvestmentWithCrBal.Checked = True And Chk_CurrentAssetsCrBal.Checked = True And Chk_LoanAdvAssetsCrBal.Checked = True And Chk_SundryDebtorsCrBal.Checked = True And Chk_BankAccCrBal.Checked = True And Chk_CapitalAccountWithDrBal.Checked = True And Chk_LoadLiabtDrBal.Checked = True And
           Chk_SecuredLoansWithDrBal.Checked = True And Chk_UnsecureLoadDrBal.Checked = True And Chk_CurrLiatDrBal.Checked = True And Chk_DutiesTaxesDrBal.Checked = True And Chk_ProvisionsWithDrBal.Checked = True And Chk_SundryCreditorsDrBal.Checked = True And Chk_Der_InDirIncomesDrBal.Checked = True And Chk_Der_InDirExpensesDrBal.Checked = True And
           Chk_PrepaidExpensesWithCrBal.Checked = True And Chk_StockOCBWithCrZeroBal.Checked = True And Chk_PrepaidExpensesOB.Checked = True And Chk_RevenueLedgers.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as above: the dependent box here is Chk_StockOCBWithCrZeroBalVch, enabled only
    ''' while Chk_StockOCBWithCrZeroBal is checked.
    ''' </summary>
    Private Sub Chk_StockOCBWithCrZeroBal_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_StockOCBWithCrZeroBal.CheckedChanged
        If Chk_StockOCBWithCrZeroBal.Checked = True Then
            Chk_StockOCBWithCrZeroBalVch.Enabled = True
        Else
            Chk_StockOCBWithCrZeroBalVch.Enabled = False
            Chk_StockOCBWithCrZeroBalVch.Checked = False
        End If

        If Chk_FixedAssetsCrBal.Checked = True And Chk_InvestmentWithCrBal.Checked = True And Chk_CurrentAssetsCrBal.Checked = True And Chk_LoanAdvAssetsCrBal.Checked = True And Chk_SundryDebtorsCrBal.Checked = True And Chk_BankAccCrBal.Checked = True And Chk_CapitalAccountWithDrBal.Checked = True And Chk_LoadLiabtDrBal.Checked = True And
           Chk_SecuredLoansWithDrBal.Checked = True And Chk_UnsecureLoadDrBal.Checked = True And Chk_CurrLiatDrBal.Checked = True And Chk_DutiesTaxesDrBal.Checked = True And Chk_ProvisionsWithDrBal.Checked = True And Chk_SundryCreditorsDrBal.Checked = True And Chk_Der_InDirIncomesDrBal.Checked = True And Chk_Der_InDirExpensesDrBal.Checked = True And
           Chk_PrepaidExpensesWithCrBal.Checked = True And Chk_StockOCBWithCrZeroBal.Checked = True And Chk_PrepaidExpensesOB.Checked = True And Chk_RevenueLedgers.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The dependent box here is Chk_PrepaidExp_OBVch; it is cleared and disabled whenever
    ''' Chk_PrepaidExpensesOB is unchecked.
    ''' </summary>
    Private Sub Chk_PrepaidExpensesOB_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_PrepaidExpensesOB.CheckedChanged
        If Chk_PrepaidExpensesOB.Checked = True Then
            Chk_PrepaidExp_OBVch.Enabled = True
        Else
            Chk_PrepaidExp_OBVch.Enabled = False
            Chk_PrepaidExp_OBVch.Checked = False
        End If

        If Chk_FixedAssetsCrBal.Checked = True And Chk_InvestmentWithCrBal.Checked = True And Chk_CurrentAssetsCrBal.Checked = True And Chk_LoanAdvAssetsCrBal.Checked = True And Chk_SundryDebtorsCrBal.Checked = True And Chk_BankAccCrBal.Checked = True And Chk_CapitalAccountWithDrBal.Checked = True And Chk_LoadLiabtDrBal.Checked = True And
           Chk_SecuredLoansWithDrBal.Checked = True And Chk_UnsecureLoadDrBal.Checked = True And Chk_CurrLiatDrBal.Checked = True And Chk_DutiesTaxesDrBal.Checked = True And Chk_ProvisionsWithDrBal.Checked = True And Chk_SundryCreditorsDrBal.Checked = True And Chk_Der_InDirIncomesDrBal.Checked = True And Chk_Der_InDirExpensesDrBal.Checked = True And
           Chk_PrepaidExpensesWithCrBal.Checked = True And Chk_StockOCBWithCrZeroBal.Checked = True And Chk_PrepaidExpensesOB.Checked = True And Chk_RevenueLedgers.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' The dependent box here is Chk_RevenueLedgersOB rather than a ...Vch box, but the enable and
    ''' clear rule is the same.
    ''' </summary>
    Private Sub Chk_RevenueLedgers_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_RevenueLedgers.CheckedChanged
        If Chk_RevenueLedgers.Checked = True Then
            Chk_RevenueLedgersOB.Enabled = True

        Else
            Chk_RevenueLedgersOB.Enabled = False
            Chk_RevenueLedgersOB.Checked = False
        End If

        If Chk_FixedAssetsCrBal.Checked = True And Chk_InvestmentWithCrBal.Checked = True And Chk_CurrentAssetsCrBal.Checked = True And Chk_LoanAdvAssetsCrBal.Checked = True And Chk_SundryDebtorsCrBal.Checked = True And Chk_BankAccCrBal.Checked = True And Chk_CapitalAccountWithDrBal.Checked = True And Chk_LoadLiabtDrBal.Checked = True And
           Chk_SecuredLoansWithDrBal.Checked = True And Chk_UnsecureLoadDrBal.Checked = True And Chk_CurrLiatDrBal.Checked = True And Chk_DutiesTaxesDrBal.Checked = True And Chk_ProvisionsWithDrBal.Checked = True And Chk_SundryCreditorsDrBal.Checked = True And Chk_Der_InDirIncomesDrBal.Checked = True And Chk_Der_InDirExpensesDrBal.Checked = True And
           Chk_PrepaidExpensesWithCrBal.Checked = True And Chk_StockOCBWithCrZeroBal.Checked = True And Chk_PrepaidExpensesOB.Checked = True And Chk_RevenueLedgers.Checked = True Then
            Chk_SelectAll4Vchrs.Enabled = True
        Else
            Chk_SelectAll4Vchrs.Checked = False
            Chk_SelectAll4Vchrs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Needs LedgersCnt and Deleted_ShtName1 set beforehand, because both are spliced straight into
    ''' the lookup formulas.
    ''' </summary>
    Private Sub AddingParentAndPrimaryGroup()
        ' Any failure here is reported and ends this procedure, so the formatting blocks below
        ' do not run.
        Try
            ' Selecting the sheet makes it the ActiveSheet that every later call uses. ActCnt is
            ' read before any insertion and later serves as the last row to fill.
            Globals.ThisAddIn.Application.Sheets(GlobalVariable1.ActShtName).Select()
            ActCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            ' Inserting twice at C pushes the original column C two places right, leaving empty C
            ' and D beside the key column B. The original C is now at E.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

            ' Inserting twice at F keeps the shifted original column at E and opens empty F and G
            ' beside it. E then becomes the key column for the second pair.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Select()
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)


            Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
            ' Assigning plain text through FormulaR1C1 simply writes a header label.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "LN_Parent"
            Globals.ThisAddIn.Application.ActiveSheet.Range("D1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "LN_PrimaryGroup"

            Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CorrLN_Parent"
            Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CorrLN_PrimaryGroup"

            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
            ' In R1C1 notation RC[-1] from C means column B on the same row. The table spans rows
            ' 2 to LedgersCnt and columns 1 to 4 of the lookup sheet, column 2 is returned, and 0
            ' requests an exact match. For example, LedgersCnt = 500 gives R2C1:R500C4.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,2,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
            ' RC[-2] from D points back to column B as well, so C and D read the same key and
            ' return table columns 2 and 3.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,3,0)"

            Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
            ' F and G repeat the C and D lookups, keyed on column E, the original third column.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,2,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,3,0)"


            ' AutoFill copies the row-2 formulas down to row ActCnt. Math.Max keeps the target
            ' from ending above row 2, and any AutoFill error is swallowed so that the value
            ' conversion below still runs.
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2:D2").Select()
            Try
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:D" & Math.Max(ActCnt, 2)))
            Catch ex As Exception
            End Try


            ' Pasting values over the same range replaces each formula with its result, so the
            ' columns no longer depend on the lookup sheet. Keys with no exact match keep the #N/A
            ' error value.
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2:D" & Math.Max(ActCnt, 2)).Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False,
        Transpose:=False)
            ' Leaves copy mode so the copied range is no longer marked for pasting.
            Globals.ThisAddIn.Application.CutCopyMode = False

            Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G2").Select()
            Try
                ' Same fill-then-freeze sequence for F:G, with its own error swallowing.
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G" & Math.Max(ActCnt, 2)))
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G" & Math.Max(ActCnt, 2)).Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False

            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

        Catch ex As Exception
            ' Only the exception text is shown. Exit Sub skips both formatting blocks, so the
            ' sheet may be left partly changed.
            System.Windows.Forms.MessageBox.Show(ex.Message)
            Exit Sub
        End Try


        Try
            ' Formatting is applied to whole columns, header included, and runs only after the
            ' lookup steps above have completed.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:D").Select()

            ' Resets alignment so the looked-up text sits left-aligned on one line, without
            ' wrapping, indent, rotation or merged cells.
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Excel.Constants.xlLeft
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With

            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch ex As Exception
        End Try


        ' Kept in a separate Try so that a failure while formatting C:D does not stop F:G from
        ' being formatted. Errors here are silently ignored.
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Select()

            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Excel.Constants.xlLeft
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With

            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch ex As Exception
        End Try

    End Sub

End Class
