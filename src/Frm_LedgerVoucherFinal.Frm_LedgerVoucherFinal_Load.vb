' Frm_LedgerVoucherFinal's Load handler gets the ledger voucher form ready before the user acts.
' It clears the shared append-file lists and picks a QuickTip caption from global mode flags.
' Between starting and ending the progress bar, it reads the financial year bounds and loads the
' ledger checklist if the Input tab is showing. It then reads the registered Excel version into
' msoffice. Finally it switches to the Extract tab and narrows the options when a sales, purchase
' or audit-summary register flag is set. The tab check runs before the blocks that force the
' Extract tab, so ledgers load only when the form opens on Input.
Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    Friend WithEvents Rb_VchTypeVchNo As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_LedgerName As System.Windows.Forms.RadioButton
    Friend WithEvents Grp_Add As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_CLNPrimaryGroup As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CLNParent As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_LNPrimaryGroup As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_LNParent As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' GroupBox5's contents are disabled as a unit by the Load handler when an audit-summary
    ''' register flag is set.
    ''' </summary>
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_LNParent_Ext As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_LNPrimaryGrp_Ext As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CLN_PrimaryGrp_Ext As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CLN_Parent_Ext As System.Windows.Forms.CheckBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_LNPrimaryGrp_Mon As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_LNParent_Mon As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CLN_PrimaryGrp_Mon As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CLN_Parent_Mon As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridViewTextBoxColumn28 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn30 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn29 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn31 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn32 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn33 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BillType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RefName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BillDebit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BillCredit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CreditPeriod As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Chk_Inventory As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_BillWise As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Ext_BillWise As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridViewTextBoxColumn34 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn44 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn35 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn45 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn46 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn47 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn48 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn49 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Bill_Type As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Ref_Name As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BW_Debit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BW_Credit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Credit_Period As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Rb_Ext_Revenue As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Monthly_Revenue As System.Windows.Forms.RadioButton

    Private Sub Frm_LedgerVoucherFinal_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both lists live outside this method, so clearing them here makes each load start with no
        ' file names from an earlier run.
        Ary_AppendFileNames.Clear()
        Ary_DlyAppendFileNames.Clear()
        ' GST mode is checked before TCAAT_Pro mode, and within the Pro branch Sales is tested
        ' before Purchase, so both flags "True" gives "Sales-Ledgers". The flags are strings, so
        ' any value other than exactly "True", including empty, falls to "Ledger Vouchers".
        If GlobalVariable1.GSTCAAT_SelectState = True Then
            If TCAAT_PurchaseRegisterLedgers = "True" Then
                QuickTip = "Purchase - Ledgers"
            Else
                QuickTip = "Ledger Vouchers"
            End If
        ElseIf TCAAT_Pro_SelectState = True Then
            If TCAAT_SalesRegisterLedgers = "True" Then
                QuickTip = "Sales-Ledgers"
            ElseIf TCAAT_PurchaseRegisterLedgers = "True" Then
                QuickTip = "Purchase-Ledgers"
            Else
                QuickTip = "Ledger Vouchers"
            End If
        Else
            QuickTip = "Daybook - Ledger Vouchers"
        End If
        ' EndProgressBar is called at the end of the method.
        GlobalVariable1.STartProgressBar()
        ' The flag is held as the string "False", not a Boolean, and is reset on every load.
        DB_PriGrp_Status = "False"
        ' Failures in either year lookup are swallowed, so loading carries on with whatever year
        ' values those routines leave behind.
        Try
            GettingActiveFinYearStart()
        Catch ex As Exception

        End Try
        Try
            GettingActiveFinYearEnd()
        Catch ex As Exception

        End Try
        ' The tab name is compared as the literal "Input"; on any other starting tab the checklist
        ' is not filled here.
        If TabControl1.SelectedTab.Name = "Input" Then
            LoadValidLedger1()
            GlobalVariable1.SelectAll(Chk_SelectLedger1)
            ' The saved-location group appears only when both conditions hold, e.g. 300 ledgers
            ' with Chk_Ledgerwise1 checked shows it, while exactly 255 ledgers hides it. And
            ' evaluates both sides, which is harmless here since neither has side effects.
            If (Chk_SelectLedger1.Items.Count > 255) And (Chk_Ledgerwise1.Checked = True) Then
                Grp_SavedLocation.Visible = True
            Else
                Grp_SavedLocation.Visible = False
            End If
        End If
        ' Mon_Year is shown as the financial year text.
        Txt_FinYear.Text = Mon_Year
        ' Select and Focus together give the OK button the initial focus once the form is shown.
        Btn_Ok.Select()
        Btn_Ok.Focus()

        GroupBox6.Visible = False


        Try
            ' If Excel is not registered, OpenSubKey returns Nothing and the next call throws.
            ' The catch then leaves msoffice as it was. Otherwise msoffice gets the default value
            ' of CurVer, a ProgID string.
            Using rgstryXLApp = My.Computer.Registry.ClassesRoot.OpenSubKey("Excel.Application", False)
                Dim rgstryXL = rgstryXLApp.OpenSubKey("CurVer", False)
                msoffice = rgstryXL.GetValue("").ToString
                rgstryXL.Close()
            End Using

        Catch ex As Exception

        End Try
        Try
            ' The sales and purchase blocks set identical state, so with both flags "True" the
            ' result is the same as with either one.
            If TCAAT_SalesRegisterLedgers = "True" Then
                TabControl1.SelectedTab = Extract
                Chk_Ledgerwise.Checked = False
                Chk_Ledgerwise.Enabled = True
                Chk_PrimaryGroup.Checked = True
            End If
            If TCAAT_PurchaseRegisterLedgers = "True" Then
                TabControl1.SelectedTab = Extract
                Chk_Ledgerwise.Checked = False
                Chk_Ledgerwise.Enabled = True
                Chk_PrimaryGroup.Checked = True
            End If
        Catch ex As Exception

        End Try
        Try
            ' Each option is unchecked before it is disabled, so the user cannot be left with a
            ' checked box they can no longer clear. Primary-group selection is not forced here,
            ' unlike the two register blocks above.
            If TCAAT_AuditSummariesSalesReg_Ledgers = "True" Or TCAAT_AuditSummariesPurcReg_Ledgers = "True" Then
                TabControl1.SelectedTab = Extract
                Chk_Ledgerwise.Checked = False
                Chk_Ledgerwise.Enabled = True
                Rb_SpecificVch.Enabled = False
                Chk_DisplayNarration.Checked = False
                Chk_DisplayNarration.Enabled = False
                Chk_Columnar.Checked = False
                Chk_Columnar.Enabled = False
                Chk_Trendlines.Checked = False
                Chk_Trendlines.Enabled = False
                Chk_IndexSheet.Checked = False
                Chk_IndexSheet.Enabled = False
                GroupBox5.Enabled = False
            End If
        Catch ex As Exception

        End Try

        ' Pairs with STartProgressBar; it runs after the last guarded block, so a failure caught
        ' in any Try above still reaches it.
        GlobalVariable1.EndProgressBar()
    End Sub
End Class
