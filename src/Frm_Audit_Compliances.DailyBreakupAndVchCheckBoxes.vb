' Keeps the audit form's output-mode radio buttons and its option checkbox captions in step, and
' adds Parent and PrimaryGroup columns to an Excel sheet. Choosing Daily Breakup asks the user to
' confirm, and answering No falls back to Vouchers; otherwise the option checkboxes and the
' select-all box are relabelled to match the chosen mode. Ticking any option checkbox while no
' mode is chosen selects Vouchers, so ticking an option never leaves all three modes clear.
' AddParentAndPrimaryGroup works on whatever sheet is active in the add-in's Excel application. It
' looks up each row's column B value in the sheet named by Deleted_ShtName1, across rows 2 to
' LedgersCnt, then turns the results into plain values and formats the sheet.
Imports System.Data.DataSetExtensions
Imports System.Data.OleDb
Imports System.Drawing.Text
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Excel.Extensions
Imports Microsoft.Vbe.Interop
Imports Microsoft.VisualBasic.FileIO
Imports DGVPrinterHelper
Imports WINCER_PF
Imports System.Data.SqlClient
Imports System.Management
Imports System.Net.NetworkInformation
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json
Imports System.Net.Http

Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

#Region "Forms Controls"
    ''' <summary>
    ''' Only Rb_DailyBreakup's CheckedChanged reaches this handler, so it runs when Daily Breakup
    ''' becomes checked or cleared. The Vouchers and Ledgers branches run only when Daily Breakup is
    ''' cleared while one of those is checked. Moving directly between Vouchers and Ledgers never
    ''' reaches this code.
    ''' </summary>
    Private Sub Rb_DailyBreakup_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_DailyBreakup.CheckedChanged
        ' If Daily Breakup is cleared and neither other mode is checked, no branch matches and the
        ' captions stay as they are.
        If Rb_DailyBreakup.Checked = True Then
            ' The result is compared with the numeric values of DialogResult: 6 is Yes and 7 is
            ' No.
            Select Case MessageBox.Show("Daily Breakup option results will be display in separate worksheets for each ledgers. Do you want to perform?" & vbNewLine & " Click ""Yes"" to perform the function." & vbNewLine & " Click ""No"" to exit.", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                ' Yes does nothing here, so control leaves the Select and relabels the options as
                ' Breakup.
                Case 6
                ' No checks Vouchers and exits before any caption changes. The Vouchers captions
                ' appear only if this handler fires again later with Daily Breakup cleared.
                Case 7
                    Rb_Vouchers.Checked = True
                    Exit Sub
            End Select
            ' All eighteen option checkboxes take the mode name as their caption, and the
            ' select-all box is worded to match. A new option checkbox must be added to all three
            ' branches, or its caption will go stale when the mode changes.
            Chk_TransInDutiesTaxesAcsDuringYearVch.Text = "Breakup"
            Chk_GSTLiabilityDuringYearVch.Text = "Breakup"
            Chk_CustomerWithoutGSTNoVch.Text = "Breakup"
            Chk_SellerWithoutGSTNoVch.Text = "Breakup"
            Chk_ExpenseVchWithGSTVch.Text = "Breakup"
            Chk_ExpenseVchWithoutGSTVch.Text = "Breakup"
            Chk_IncomeVchwithGSTVch.Text = "Breakup"
            Chk_IncomeVchwithoutGSTVch.Text = "Breakup"
            Chk_ExpenseVchwithTDSVch.Text = "Breakup"
            Chk_ExpenseVchwithoutTDSVch.Text = "Breakup"
            Chk_CusSupWithDupGSTNoVch.Text = "Breakup"
            Chk_TDSLiabilityDuringYearVch.Text = "Breakup"
            Chk_PrepaidExpenses_BillWiseVch.Text = "Breakup"
            Chk_LS_NegativeLedgersVch.Text = "Breakup"
            Chk_NegativeStockVch.Text = "Breakup"
            Chk_NegativeBalanceInCashAcsVch.Text = "Breakup"
            Chk_ListOfRelationTypeTransactionsVch.Text = "Breakup"
            Chk_TransInSuspenseAcsVch.Text = "Breakup"
            Chk_SelectAll4Vchrs.Text = "Select All for Breakup"
        ElseIf Rb_Vouchers.Checked = True Then
            Chk_TransInDutiesTaxesAcsDuringYearVch.Text = "Vouchers"
            Chk_GSTLiabilityDuringYearVch.Text = "Vouchers"
            Chk_CustomerWithoutGSTNoVch.Text = "Vouchers"
            Chk_SellerWithoutGSTNoVch.Text = "Vouchers"
            Chk_ExpenseVchWithGSTVch.Text = "Vouchers"
            Chk_ExpenseVchWithoutGSTVch.Text = "Vouchers"
            Chk_IncomeVchwithGSTVch.Text = "Vouchers"
            Chk_IncomeVchwithoutGSTVch.Text = "Vouchers"
            Chk_ExpenseVchwithTDSVch.Text = "Vouchers"
            Chk_ExpenseVchwithoutTDSVch.Text = "Vouchers"
            Chk_CusSupWithDupGSTNoVch.Text = "Vouchers"
            Chk_TDSLiabilityDuringYearVch.Text = "Vouchers"
            Chk_PrepaidExpenses_BillWiseVch.Text = "Vouchers"
            Chk_LS_NegativeLedgersVch.Text = "Vouchers"
            Chk_NegativeStockVch.Text = "Vouchers"
            Chk_NegativeBalanceInCashAcsVch.Text = "Vouchers"
            Chk_ListOfRelationTypeTransactionsVch.Text = "Vouchers"
            Chk_TransInSuspenseAcsVch.Text = "Vouchers"
            Chk_SelectAll4Vchrs.Text = "Select All for Vouchers"
        ElseIf Rb_Ledgers.Checked = True Then
            Chk_TransInDutiesTaxesAcsDuringYearVch.Text = "Ledgers"
            Chk_GSTLiabilityDuringYearVch.Text = "Ledgers"
            Chk_CustomerWithoutGSTNoVch.Text = "Ledgers"
            Chk_SellerWithoutGSTNoVch.Text = "Ledgers"
            Chk_ExpenseVchWithGSTVch.Text = "Ledgers"
            Chk_ExpenseVchWithoutGSTVch.Text = "Ledgers"
            Chk_IncomeVchwithGSTVch.Text = "Ledgers"
            Chk_IncomeVchwithoutGSTVch.Text = "Ledgers"
            Chk_ExpenseVchwithTDSVch.Text = "Ledgers"
            Chk_ExpenseVchwithoutTDSVch.Text = "Ledgers"
            Chk_CusSupWithDupGSTNoVch.Text = "Ledgers"
            Chk_TDSLiabilityDuringYearVch.Text = "Ledgers"
            Chk_PrepaidExpenses_BillWiseVch.Text = "Ledgers"
            Chk_LS_NegativeLedgersVch.Text = "Ledgers"
            Chk_NegativeStockVch.Text = "Ledgers"
            Chk_NegativeBalanceInCashAcsVch.Text = "Ledgers"
            Chk_ListOfRelationTypeTransactionsVch.Text = "Ledgers"
            Chk_TransInSuspenseAcsVch.Text = "Ledgers"
            Chk_SelectAll4Vchrs.Text = "Select All for Ledgers"
        End If
    End Sub
#End Region

#Region "Add Parent and Pprimary Group"
    ''' <summary>
    ''' Every step works on the active sheet through Select and Selection, so that sheet must stay
    ''' active for the whole call. Deleted_ShtName1 and LedgersCnt must already name the lookup
    ''' sheet and its last row. The sheet name is placed in the formula unquoted.
    ''' </summary>
    Private Sub AddParentAndPrimaryGroup()
        Dim Lst_Row As Integer
        ' This is a count of used rows, not a row number. It matches the last data row only when
        ' the used range starts at row 1. For example, a header plus 100 data rows gives 101, and
        ' the fill covers G2:H101.
        Lst_Row = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select
        ' The headers are written before the formulas, so the fill and copy below start at row 2
        ' and leave row 1 as text.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
        Globals.ThisAddIn.Application.ActiveSheet.Range("H1").Select
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select
        ' RC[-5] from column G is column B of the same row. R2C1:R{LedgersCnt}C4 is
        ' A2:D{LedgersCnt} on the lookup sheet. For example, LedgersCnt = 500 gives A2:D500. Index
        ' 2 returns that range's second column, and the 0 demands an exact match.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-5]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,2,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("H2").Select
        ' RC[-6] from column H is also column B, so both columns key on the same value. Index 3
        ' returns the lookup range's third column.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-6]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,3,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2:H2").Select
        ' AutoFill copies the relative formulas down, so each row looks up its own column B value.
        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("G2:H" & Lst_Row))
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2:H" & Lst_Row).Select
        ' The formulas are copied and pasted back onto themselves as values. After this, G and H
        ' no longer depend on the lookup sheet, so changing or removing that sheet leaves the
        ' results intact.
        Globals.ThisAddIn.Application.Selection.Copy
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
        ' Clearing CutCopyMode ends the copy marquee after the paste.
        Globals.ThisAddIn.Application.CutCopyMode = False
        ' Columns are autofitted after the paste, so widths follow the final values rather than
        ' the formulas.
        Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
        Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit
        ' The values in G and H are left-aligned. The header row is centred separately below.
        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:H").Select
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
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        ' End(xlToRight) from A1 stops at the last filled cell before the first blank header. If
        ' B1 is empty, it runs to the sheet's last column instead.
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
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
        ' The current DisplayAlerts setting is saved, so the Finally block can put back whatever
        ' the caller had.
        Dim PrevAlerts As Boolean = Globals.ThisAddIn.Application.DisplayAlerts
        Try
            ' Alerts are turned off so Replace does not stop to show a dialog.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("G:H").Select
            ' Cells in G:H whose whole content matches #N/A are cleared. #N/A is what VLOOKUP
            ' gives when column B has no exact match in the lookup range.
            Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", _
                            Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, _
                            SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                            ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
        Catch ex As Exception
        Finally
            ' This runs whether Replace succeeds or throws. The empty Catch swallows any error, so
            ' the caller carries on either way.
            Globals.ThisAddIn.Application.DisplayAlerts = PrevAlerts
        End Try
        ' The sheet is left with A1 selected.
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
    End Sub
#End Region

#Region "DataGridView Check Boxes"

    ''' <summary>
    ''' Every option checkbox handler below follows the same rule. When a box is ticked and no mode
    ''' is checked, Vouchers is selected. Clearing a box never changes the mode.
    ''' </summary>
    Private Sub Chk_TransInDutiesTaxesAcsDuringYearVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_TransInDutiesTaxesAcsDuringYearVch.CheckedChanged
        If Chk_TransInDutiesTaxesAcsDuringYearVch.Checked = True Then
            ' This fires only when all three modes are clear. Since Daily Breakup is already
            ' clear, checking Vouchers does not change it, so the caption handler is not triggered
            ' from here.
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                ' Vouchers is the default mode. Checking it here does not show the Daily Breakup
                ' confirmation.
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' This handler applies the same default-mode rule to the GST liability option.
    ''' </summary>
    Private Sub Chk_GSTLiabilityDuringYearVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_GSTLiabilityDuringYearVch.CheckedChanged
        If Chk_GSTLiabilityDuringYearVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' This handler applies the same default-mode rule to the TDS liability option.
    ''' </summary>
    Private Sub Chk_TDSLiabilityDuringYearVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_TDSLiabilityDuringYearVch.CheckedChanged
        If Chk_TDSLiabilityDuringYearVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    Private Sub Chk_CustomerWithoutGSTNoVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CustomerWithoutGSTNoVch.CheckedChanged
        If Chk_CustomerWithoutGSTNoVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    Private Sub Chk_SellerWithoutGSTNoVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SellerWithoutGSTNoVch.CheckedChanged
        If Chk_SellerWithoutGSTNoVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    Private Sub Chk_ExpenseVchWithGSTVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_ExpenseVchWithGSTVch.CheckedChanged
        If Chk_ExpenseVchWithGSTVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    Private Sub Chk_ExpenseVchWithoutGSTVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_ExpenseVchWithoutGSTVch.CheckedChanged
        If Chk_ExpenseVchWithoutGSTVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    Private Sub Chk_IncomeVchwithGSTVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_IncomeVchwithGSTVch.CheckedChanged
        If Chk_IncomeVchwithGSTVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    Private Sub Chk_IncomeVchwithoutGSTVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_IncomeVchwithoutGSTVch.CheckedChanged
        If Chk_IncomeVchwithoutGSTVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    Private Sub Chk_ExpenseVchwithTDSVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_ExpenseVchwithTDSVch.CheckedChanged
        If Chk_ExpenseVchwithTDSVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    Private Sub Chk_ExpenseVchwithoutTDSVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_ExpenseVchwithoutTDSVch.CheckedChanged
        If Chk_ExpenseVchwithoutTDSVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' This handler applies the same default-mode rule to the duplicate GST number option.
    ''' </summary>
    Private Sub Chk_CusSupWithDupGSTNoVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_CusSupWithDupGSTNoVch.CheckedChanged
        If Chk_CusSupWithDupGSTNoVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    Private Sub Chk_PrepaidExpenses_BillWiseVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_PrepaidExpenses_BillWiseVch.CheckedChanged
        If Chk_PrepaidExpenses_BillWiseVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    Private Sub Chk_LS_NegativeLedgersVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_LS_NegativeLedgersVch.CheckedChanged
        If Chk_LS_NegativeLedgersVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    Private Sub Chk_NegativeStockVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_NegativeStockVch.CheckedChanged
        If Chk_NegativeStockVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    Private Sub Chk_NegativeBalanceInCashAcsVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_NegativeBalanceInCashAcsVch.CheckedChanged
        If Chk_NegativeBalanceInCashAcsVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    Private Sub Chk_ListOfRelationTypeTransactionsVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_ListOfRelationTypeTransactionsVch.CheckedChanged
        If Chk_ListOfRelationTypeTransactionsVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' This handler applies the same default-mode rule to the last option checkbox. Any new option
    ''' needs its own handler like this one, or ticking it could leave no mode chosen.
    ''' </summary>
    Private Sub Chk_TransInSuspenseAcsVch_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_TransInSuspenseAcsVch.CheckedChanged
        If Chk_TransInSuspenseAcsVch.Checked = True Then
            If Rb_Vouchers.Checked = False And Rb_Ledgers.Checked = False And Rb_DailyBreakup.Checked = False Then
                Rb_Vouchers.Checked = True
            End If
        End If
    End Sub

#End Region
End Class
