' Formats the output worksheet's columns in the add-in's Excel application and keeps the form's
' bill-wise export options consistent with each other. Chk_BillWiseVouchers mirrors into
' Rb_BillWiseVouchers, whose handler locks or unlocks the row/column layout group.
' Chk_BillWiseLedgers enables the ledger list and refills it through LoadValidLedger, then
' SelectAll.
Imports System.Windows
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualBasic.CompilerServices

Partial Public Class Frm_BillWiseTrans
    Inherits System.Windows.Forms.Form

    Friend WithEvents Rb_Column_Wise As RadioButton
    Friend WithEvents Rb_Row_Wise As RadioButton
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Rb_BillWiseVouchers As RadioButton
    Friend WithEvents Chk_Ledgerwise As CheckBox
    Friend WithEvents Chk_SelectLedger As CheckedListBox

    ''' <summary>
    ''' Formats through Select and Selection, so each format lands on whichever sheet is active.
    ''' Column A gets a date format, and the ranges after it alternate text format and the Comma
    ''' style up to AF. Exceptions are swallowed, so a failure midway leaves the earlier columns
    ''' formatted and the later ones unchanged.
    ''' </summary>
    Private Sub Excel_Alignment()
        Try
            'Columns Format Setup
            Globals.ThisAddIn.Application.Columns("A:A").Select()
            Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"
            Globals.ThisAddIn.Application.Columns("B:D").Select()
            Globals.ThisAddIn.Application.Selection.NumberFormat = "@"
            Globals.ThisAddIn.Application.Columns("E:F").Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Globals.ThisAddIn.Application.Columns("G:J").Select()
            Globals.ThisAddIn.Application.Selection.NumberFormat = "@"
            Globals.ThisAddIn.Application.Columns("K:L").Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Globals.ThisAddIn.Application.Columns("M:N").Select()
            Globals.ThisAddIn.Application.Selection.NumberFormat = "@"
            Globals.ThisAddIn.Application.Columns("O:P").Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Globals.ThisAddIn.Application.Columns("Q:R").Select()
            Globals.ThisAddIn.Application.Selection.NumberFormat = "@"
            Globals.ThisAddIn.Application.Columns("S:T").Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Globals.ThisAddIn.Application.Columns("U:V").Select()
            Globals.ThisAddIn.Application.Selection.NumberFormat = "@"
            Globals.ThisAddIn.Application.Columns("W:X").Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Globals.ThisAddIn.Application.Columns("Y:Z").Select()
            Globals.ThisAddIn.Application.Selection.NumberFormat = "@"
            Globals.ThisAddIn.Application.Columns("AA:AB").Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Globals.ThisAddIn.Application.Columns("AC:AF").Select()
            Globals.ThisAddIn.Application.Selection.NumberFormat = "@"


            'Select Cell A1
            Globals.ThisAddIn.Application.Range("A1").Select()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Both branches set row-wise, so any toggle of this option discards an earlier column-wise
    ''' choice. The layout group is locked only while bill-wise vouchers is selected.
    ''' </summary>
    Private Sub Rb_BillWiseVouchers_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_BillWiseVouchers.CheckedChanged
        If Rb_BillWiseVouchers.Checked Then
            GroupBox3.Enabled = False
            Rb_Row_Wise.Checked = True
            Rb_Column_Wise.Checked = False

        Else
            GroupBox3.Enabled = True
            Rb_Row_Wise.Checked = True
            Rb_Column_Wise.Checked = False

        End If
    End Sub

    ''' <summary>
    ''' Handles Click rather than CheckedChanged, so only a user click copies the box's state into
    ''' the radio button.
    ''' </summary>
    Private Sub Chk_BillWiseVouchers_Click(sender As Object, e As EventArgs) Handles Chk_BillWiseVouchers.Click
        If Chk_BillWiseVouchers.Checked Then
            Rb_BillWiseVouchers.Checked = True

        ElseIf Chk_BillWiseVouchers.Checked = False Then
            ' Clearing the radio button raises its CheckedChanged, which re-enables GroupBox3.
            Rb_BillWiseVouchers.Checked = False

        End If

    End Sub

    Private Sub Chk_BillWiseLedgers_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_BillWiseLedgers.CheckedChanged
        ' This branch runs only when ledgers is the sole bill-wise option ticked. It clears and
        ' disables the selected-voucher option and locks the layout group.
        If Chk_BillWiseLedgers.Checked = True And Chk_BillWiseTransactions.Checked = False And Chk_BillWiseVouchers.Checked = False Then
            Rb_SelectedVch.Checked = False
            Rb_SelectedVch.Enabled = False
            GroupBox3.Enabled = False
            Chk_Ledgerwise.Enabled = True

            ' The list is refilled before SelectAll, so the selection applies to the freshly
            ' loaded ledgers.
            LoadValidLedger()
            SelectAll(Chk_SelectLedger)

        ElseIf Chk_BillWiseLedgers.Checked = True Then
            Chk_Ledgerwise.Enabled = True
            LoadValidLedger()
            SelectAll(Chk_SelectLedger)

        Else
            Rb_SelectedVch.Enabled = True
            ' The layout group is re-enabled only when bill-wise vouchers isn't selected, which
            ' matches the rule in Rb_BillWiseVouchers_CheckedChanged.
            GroupBox3.Enabled = Not Rb_BillWiseVouchers.Checked
            Chk_Ledgerwise.Enabled = False
        End If
    End Sub


End Class
