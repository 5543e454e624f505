' Keeps an audit form's output mode and its per-group check boxes in step, and adds Parent and
' PrimaryGroup columns to the active Excel sheet. The Rb_DailyBreakup handler relabels twenty
' group check boxes and the select-all box to match the chosen mode (Breakup, Vouchers or
' Ledgers), after asking the user to confirm daily breakup. Each group check box handler picks
' Vouchers as the default mode when a box is ticked with no mode chosen. AddParentAndPrimaryGroup
' looks up each row in a ledger sheet named by Deleted_ShtName1, then turns the results into plain
' values and formats the sheet.
Imports Microsoft.Office.Interop
Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs only when Rb_DailyBreakup's own state changes, both when it becomes checked and when it
    ''' is cleared. When it is cleared, the Vouchers or Ledgers branch relabels according to
    ''' whichever of those is checked at that moment. Switching straight between Vouchers and
    ''' Ledgers does not raise this handler, so the labels then stay as they were.
    ''' </summary>
    Private Sub Rb_DailyBreakup_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rb_DailyBreakup.CheckedChanged
        If Rb_DailyBreakup.Checked = True Then
            Dim itm As Object
            ' The dialog offers only Yes and No, so exactly one of the two branches below applies.
            itm = MessageBox.Show("Daily Breakup option results will be display in separate worksheets for each ledgers. Do you want to perform?" & vbNewLine & " Click ""Yes"" to perform the function." & vbNewLine & " Click ""No"" to exit.", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            ' Yes has no action of its own: control falls through to the relabelling below.
            If itm = Windows.Forms.DialogResult.Yes Then

            ElseIf itm = Windows.Forms.DialogResult.No Then
                ' No moves the mode back to Vouchers. If this clears Rb_DailyBreakup, this handler
                ' runs again and takes the Vouchers branch, so the labels still end up matching.
                ' Exit Sub then keeps the outer call from writing "Breakup" over them.
                Rb_Vouchers.Checked = True
                Exit Sub
            End If

            ' The same twenty group boxes are relabelled in each of the three branches. A box
            ' added to one branch must be added to all three, or its caption will show a stale
            ' mode.
            Chk_FixedAssets_CrBal.Text = ("Breakup")
            Chk_Investment_CrBal.Text = ("Breakup")
            Chk_CurrentAssets_CrBal.Text = ("Breakup")
            Chk_LoadAdvAssets_CrBal.Text = ("Breakup")
            Chk_SundryDeb_CrBal.Text = ("Breakup")
            Chk_BankAccount_CrBal.Text = ("Breakup")
            Chk_CapitalAccount_DrBal.Text = ("Breakup")
            Chk_LoadLiab_DrBal.Text = ("Breakup")
            Chk_SecuredLoans_DrBal.Text = ("Breakup")
            Chk_UnsecuredLoan_DrBal.Text = ("Breakup")
            Chk_CurrLiab_DrBal.Text = ("Breakup")
            Chk_DutiesTaxesDrBalVch.Text = ("Breakup")
            Chk_ProvisionsWithDrBalVch.Text = ("Breakup")
            Chk_SundryCreditor_DrBal.Text = ("Breakup")
            Chk_DirInDirIncome_DrBal.Text = ("Breakup")
            Chk_DirInDirExp_CrBal.Text = ("Breakup")
            Chk_PrepaidExpensesWithCrBalVch.Text = ("Breakup")
            Chk_StockOCBWithCrZeroBalVch.Text = ("Breakup")
            Chk_PrepaidExp_OBVch.Text = ("Breakup")
            Chk_RevenueLedgersOB.Text = ("Breakup")
            ' The select-all caption follows the mode too, so the user can see which output it
            ' will tick for.
            Chk_SelectAll4Vchrs.Text = ("Select All for Breakup")
        ElseIf Rb_Vouchers.Checked = True Then
            Chk_FixedAssets_CrBal.Text = ("Vouchers")
            Chk_Investment_CrBal.Text = ("Vouchers")
            Chk_CurrentAssets_CrBal.Text = ("Vouchers")
            Chk_LoadAdvAssets_CrBal.Text = ("Vouchers")
            Chk_SundryDeb_CrBal.Text = ("Vouchers")
            Chk_BankAccount_CrBal.Text = ("Vouchers")
            Chk_CapitalAccount_DrBal.Text = ("Vouchers")
            Chk_LoadLiab_DrBal.Text = ("Vouchers")
            Chk_SecuredLoans_DrBal.Text = ("Vouchers")
            Chk_UnsecuredLoan_DrBal.Text = ("Vouchers")
            Chk_CurrLiab_DrBal.Text = ("Vouchers")
            Chk_DutiesTaxesDrBalVch.Text = ("Vouchers")
            Chk_ProvisionsWithDrBalVch.Text = ("Vouchers")
            Chk_SundryCreditor_DrBal.Text = ("Vouchers")
            Chk_DirInDirIncome_DrBal.Text = ("Vouchers")
            Chk_DirInDirExp_CrBal.Text = ("Vouchers")
            Chk_PrepaidExpensesWithCrBalVch.Text = ("Vouchers")
            Chk_StockOCBWithCrZeroBalVch.Text = ("Vouchers")
            Chk_PrepaidExp_OBVch.Text = ("Vouchers")
            Chk_RevenueLedgersOB.Text = ("Vouchers")
            Chk_SelectAll4Vchrs.Text = ("Select All for Vouchers")
        ElseIf Rb_Ledgers.Checked = True Then
            Chk_FixedAssets_CrBal.Text = ("Ledgers")
            Chk_Investment_CrBal.Text = ("Ledgers")
            Chk_CurrentAssets_CrBal.Text = ("Ledgers")
            Chk_LoadAdvAssets_CrBal.Text = ("Ledgers")
            Chk_SundryDeb_CrBal.Text = ("Ledgers")
            Chk_BankAccount_CrBal.Text = ("Ledgers")
            Chk_CapitalAccount_DrBal.Text = ("Ledgers")
            Chk_LoadLiab_DrBal.Text = ("Ledgers")
            Chk_SecuredLoans_DrBal.Text = ("Ledgers")
            Chk_UnsecuredLoan_DrBal.Text = ("Ledgers")
            Chk_CurrLiab_DrBal.Text = ("Ledgers")
            Chk_DutiesTaxesDrBalVch.Text = ("Ledgers")
            Chk_ProvisionsWithDrBalVch.Text = ("Ledgers")
            Chk_SundryCreditor_DrBal.Text = ("Ledgers")
            Chk_DirInDirIncome_DrBal.Text = ("Ledgers")
            Chk_DirInDirExp_CrBal.Text = ("Ledgers")
            Chk_PrepaidExpensesWithCrBalVch.Text = ("Ledgers")
            Chk_StockOCBWithCrZeroBalVch.Text = ("Ledgers")
            Chk_PrepaidExp_OBVch.Text = ("Ledgers")
            Chk_RevenueLedgersOB.Text = ("Ledgers")
            Chk_SelectAll4Vchrs.Text = ("Select All for Ledgers")
        End If

    End Sub

    ''' <summary>
    ''' Expects a sheet with headers in row 1, the ledger name in column B, and free columns G and
    ''' H. Deleted_ShtName1 and LedgersCnt must name the lookup sheet and its last used row before
    ''' this is called.
    ''' </summary>
    Private Sub AddParentAndPrimaryGroup()
        Dim Rowindex As Integer = 0
        ' The used-range row count is taken as the last data row, which holds only when the used
        ' range starts at row 1. For example, 40 used rows means rows 2 to 40 get lookups.
        Rowindex = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count())
        Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = ("Parent")
        Globals.ThisAddIn.Application.ActiveSheet.Range("H1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = ("PrimaryGroup")
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
        ' G2 looks up column B (RC[-5] from G) in A2:D of the ledger sheet and takes column 2,
        ' with an exact match. With LedgersCnt = 150 the table is R2C1:R150C4. The sheet name goes
        ' into the formula without quotes, so it must be a name Excel accepts unquoted in a
        ' reference.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = ("=VLOOKUP(RC[-5]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,2,0)")
        Globals.ThisAddIn.Application.ActiveSheet.Range("H2").Select()
        ' H2 also looks up column B (RC[-6] from H), but takes column 3 of the same table.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = ("=VLOOKUP(RC[-6]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,3,0)")
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2:H2").Select()
        ' Copies both row-2 formulas down through the last used row, giving every data row its own
        ' lookup.
        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("G2:H" & Rowindex & ""))
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2:H" & Rowindex & "").Select()
        ' Copying the filled block and pasting it back as values replaces the formulas with their
        ' results. After this, the columns no longer depend on the lookup sheet.
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
        ' Ends copy mode so the copied range is no longer marked and a later paste cannot reuse
        ' it.
        Globals.ThisAddIn.Application.CutCopyMode = False
        Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
        ' Autofit runs after the values are in place, so the widths fit the looked-up text rather
        ' than the formulas.
        Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
        ' The Parent and PrimaryGroup columns are left aligned. Row 1 of these columns is
        ' re-centred by the header step below.
        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:H").Select()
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

        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        ' The selection runs from A1 rightward to the last filled cell before the first blank.
        ' Only a header row with no gaps gets centred across its whole width.
        With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
            .Select()
        End With
        With Globals.ThisAddIn.Application.Selection
            .HorizontalAlignment = Excel.Constants.xlCenter
            .VerticalAlignment = Excel.Constants.xlCenter
            .WrapText = False
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = Excel.Constants.xlContext
            .MergeCells = False
        End With

        Try
            ' Alerts are switched off before the replace, and this method never turns them back
            ' on, so they stay off after it returns.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("G:H").Select()
            ' Rows with no match in the ledger sheet hold #N/A after the value paste. A whole-cell
            ' replace empties exactly those cells and leaves any text that merely contains the
            ' characters.
            Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="",
        LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
        ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch ex As Exception

        End Try
        ' Ends with A1 selected whether or not the replace step succeeded.
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
    End Sub

    ''' <summary>
    ''' Unticking a box has no effect. Ticking one with no mode chosen selects Vouchers.
    ''' Rb_DailyBreakup was already unchecked in that case, so its handler does not run and the
    ''' captions are not relabelled by this default.
    ''' </summary>
    Private Sub Chk_FixedAssets_CrBal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_FixedAssets_CrBal.CheckedChanged
        If Chk_FixedAssets_CrBal.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same default as the fixed assets box: a tick with no mode chosen selects Vouchers.
    ''' </summary>
    Private Sub Chk_Investment_CrBal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_Investment_CrBal.CheckedChanged
        If Chk_Investment_CrBal.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ticking this box with no mode chosen sets Vouchers. Any other tick or untick leaves the mode
    ''' alone.
    ''' </summary>
    Private Sub Chk_CurrentAssets_CrBal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_CurrentAssets_CrBal.CheckedChanged
        If Chk_CurrentAssets_CrBal.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The And operators check all three radio buttons. Only when none is checked is Vouchers
    ''' forced on.
    ''' </summary>
    Private Sub Chk_LoadAdvAssets_CrBal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_LoadAdvAssets_CrBal.CheckedChanged
        If Chk_LoadAdvAssets_CrBal.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the Vouchers default only while the box becomes checked, never when it is cleared.
    ''' </summary>
    Private Sub Chk_SundryDeb_CrBal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_SundryDeb_CrBal.CheckedChanged
        If Chk_SundryDeb_CrBal.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' A mode already chosen, including Daily Breakup, is kept as it is.
    ''' </summary>
    Private Sub Chk_BankAccount_CrBal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_BankAccount_CrBal.CheckedChanged
        If Chk_BankAccount_CrBal.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Forces the Vouchers mode only when the tick would otherwise leave the form with no mode.
    ''' </summary>
    Private Sub Chk_CapitalAccount_DrBal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_CapitalAccount_DrBal.CheckedChanged
        If Chk_CapitalAccount_DrBal.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Setting Rb_Vouchers here does not prompt the user. Only choosing Daily Breakup raises the
    ''' confirmation dialog.
    ''' </summary>
    Private Sub Chk_LoadLiab_DrBal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_LoadLiab_DrBal.CheckedChanged
        If Chk_LoadLiab_DrBal.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unticking does nothing. Ticking with no mode chosen sets the mode to Vouchers.
    ''' </summary>
    Private Sub Chk_SecuredLoans_DrBal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_SecuredLoans_DrBal.CheckedChanged
        If Chk_SecuredLoans_DrBal.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ticking this box with no mode chosen selects Vouchers. A mode that is already set stays as
    ''' it is.
    ''' </summary>
    Private Sub Chk_UnsecuredLoan_DrBal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_UnsecuredLoan_DrBal.CheckedChanged
        If Chk_UnsecuredLoan_DrBal.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same three-way test as the other group boxes, so the default mode is the same
    ''' wherever the first tick lands.
    ''' </summary>
    Private Sub Chk_CurrLiab_DrBal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_CurrLiab_DrBal.CheckedChanged
        If Chk_CurrLiab_DrBal.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' A tick with no mode chosen selects Vouchers. Clearing the box leaves the mode unchanged.
    ''' </summary>
    Private Sub Chk_DutiesTaxesDrBalVch_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_DutiesTaxesDrBalVch.CheckedChanged
        If Chk_DutiesTaxesDrBalVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' When no mode is chosen, a tick here makes Vouchers the mode, the same as every other group
    ''' box.
    ''' </summary>
    Private Sub Chk_ProvisionsWithDrBalVch_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_ProvisionsWithDrBalVch.CheckedChanged
        If Chk_ProvisionsWithDrBalVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the check transition matters here. The mode is left alone when the box is cleared.
    ''' </summary>
    Private Sub Chk_SundryCreditor_DrBal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_SundryCreditor_DrBal.CheckedChanged
        If Chk_SundryCreditor_DrBal.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Falls back to Vouchers when this box is ticked and none of the three mode buttons is set.
    ''' </summary>
    Private Sub Chk_DirInDirIncome_DrBal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_DirInDirIncome_DrBal.CheckedChanged
        If Chk_DirInDirIncome_DrBal.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' An existing choice of Ledgers or Daily Breakup survives this tick untouched.
    ''' </summary>
    Private Sub Chk_DirInDirExp_CrBal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_DirInDirExp_CrBal.CheckedChanged
        If Chk_DirInDirExp_CrBal.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' A tick with no mode chosen makes Vouchers the mode. Other changes to this box leave the mode
    ''' alone.
    ''' </summary>
    Private Sub Chk_PrepaidExpensesWithCrBalVch_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_PrepaidExpensesWithCrBalVch.CheckedChanged
        If Chk_PrepaidExpensesWithCrBalVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Whichever box is ticked first decides nothing about the mode beyond this Vouchers default.
    ''' </summary>
    Private Sub Chk_StockOCBWithCrZeroBalVch_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_StockOCBWithCrZeroBalVch.CheckedChanged
        If Chk_StockOCBWithCrZeroBalVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ticking this box when no mode is chosen selects Vouchers. Unticking it leaves the mode as it
    ''' is.
    ''' </summary>
    Private Sub Chk_PrepaidExp_OBVch_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_PrepaidExp_OBVch.CheckedChanged
        If Chk_PrepaidExp_OBVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Last of the twenty group boxes. Like the others, it only supplies the Vouchers default and
    ''' never relabels captions.
    ''' </summary>
    Private Sub Chk_RevenueLedgersOB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_RevenueLedgersOB.CheckedChanged
        If Chk_RevenueLedgersOB.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

End Class
