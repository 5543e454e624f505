<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_LedgerScrutiny_2
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_TallyGateway As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Custom As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Btn_QuickTip As System.Windows.Forms.Button
    Friend WithEvents Btn_Help As System.Windows.Forms.Button
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Btn_OK As System.Windows.Forms.Button
    Friend WithEvents Chk_IndexSheet As CheckBox
    Friend WithEvents Chk_SelectAll As CheckBox
    Friend WithEvents Chk_CustomerWithoutGSTNo As CheckBox
    Friend WithEvents Chk_ExpenseVchWithGST As CheckBox
    Friend WithEvents Chk_ExpenseVchWithoutGST As CheckBox
    Friend WithEvents Chk_SellerWithoutGSTNo As CheckBox
    Friend WithEvents Chk_CashPymtGr10k As CheckBox
    Friend WithEvents Chk_CashRctGr10k As CheckBox
    Friend WithEvents Chk_ExpenseVchwithoutTDS As CheckBox
    Friend WithEvents Chk_ExpenseVchwithTDS As CheckBox
    Friend WithEvents Chk_IncomeVchwithoutGST As CheckBox
    Friend WithEvents Chk_AdvanceFromCustomer As CheckBox
    Friend WithEvents Chk_CusSupWithDupGSTNo As CheckBox
    Friend WithEvents Chk_AdvanceToStaff As CheckBox
    Friend WithEvents Chk_AdvanceToSuppliers As CheckBox
    Friend WithEvents Chk_Monthly_BreakupExpenseLedgers As CheckBox
    Friend WithEvents Chk_Monthly_BreakupIncomeLedgers As CheckBox
    Friend WithEvents Chk_Monthly_PurchaseBy_ProductType As CheckBox
    Friend WithEvents Chk_Monthly_PurchaseBy_PurchaseType As CheckBox
    Friend WithEvents Chk_Monthly_SalesBy_ProductType As CheckBox
    Friend WithEvents Chk_Monthly_SalesBy_SalesType As CheckBox
    Friend WithEvents Chk_IncomeVchwithGST As CheckBox
    Friend WithEvents ErrorProvider1 As ErrorProvider
    Friend WithEvents Chk_SelectLedger As CheckedListBox
    Friend WithEvents DGV_DisplayExt As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn36 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn37 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn38 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn39 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn40 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn41 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn42 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn43 As DataGridViewTextBoxColumn
    Friend WithEvents Grp_Custom_Ext As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Dtp_EndDate_Ext As DateTimePicker
    Friend WithEvents Dtp_StartDate_Ext As DateTimePicker
    Friend WithEvents Label6 As Label
    Friend WithEvents DGV_ExtractMonthly As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn98 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn99 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn100 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn101 As DataGridViewTextBoxColumn
    Friend WithEvents Perc_Credit As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn102 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn103 As DataGridViewTextBoxColumn
    Friend WithEvents DGV_LedVch_Summary As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn150 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn151 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn152 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn153 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn154 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn155 As DataGridViewTextBoxColumn
    Friend WithEvents Narration As DataGridViewTextBoxColumn
    Friend WithEvents Column85 As DataGridViewTextBoxColumn
    Friend WithEvents Column86 As DataGridViewTextBoxColumn
    Friend WithEvents Column87 As DataGridViewTextBoxColumn
    Friend WithEvents Column88 As DataGridViewTextBoxColumn
    Friend WithEvents RTxt_XML As RichTextBox
    Friend WithEvents Chk_CashRctGr2L As CheckBox
    Friend WithEvents Chk_CashPymtGr2L As CheckBox
End Class
