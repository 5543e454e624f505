<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_VoucherGroup
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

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

    Friend WithEvents Btn_Ok As Button
    Friend WithEvents Btn_Cancel As Button
    Friend WithEvents Btn_Help As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Chk_OpEqual As CheckBox
    Friend WithEvents Chk_OpGreater As CheckBox
    Friend WithEvents Chk_ClGreater As CheckBox
    Friend WithEvents Chk_SelectAll As CheckBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents GroupBox7 As GroupBox
    Friend WithEvents GroupBox8 As GroupBox
    Friend WithEvents GroupBox9 As GroupBox
    Friend WithEvents GroupBox10 As GroupBox
    Friend WithEvents GroupBox11 As GroupBox
    Friend WithEvents Chk_DOB_Greater As CheckBox
    Friend WithEvents Chk_DOB_Equal As CheckBox
    Friend WithEvents Chk_DCB_Greater As CheckBox
    Friend WithEvents Chk_DCB_Equal As CheckBox
    Friend WithEvents Chk_DR_Greater As CheckBox
    Friend WithEvents Chk_Cr_Greater As CheckBox
    Friend WithEvents Chk_Cr_Equal As CheckBox
    Friend WithEvents Chk_Over_Greater As CheckBox
    Friend WithEvents Chk_Over_Equal As CheckBox
    Friend WithEvents Chk_CrOpBal_Greater As CheckBox
    Friend WithEvents Chk_CrOpBal_Equal As CheckBox
    Friend WithEvents Chk_CrClsBal_Greater As CheckBox
    Friend WithEvents Chk_CrClsBal_Equal As CheckBox
    Friend WithEvents Chk_CashInflow_greater As CheckBox
    Friend WithEvents Chk_CashInflow_Equal As CheckBox
    Friend WithEvents Chk_CashOutflow_Gretaer As CheckBox
    Friend WithEvents Chk_CashOutflow_Equal As CheckBox
    Friend WithEvents Chk_OPCB_SelectAll As CheckBox
    Friend WithEvents Chk_DRCROCB_SelectAll As CheckBox
    Friend WithEvents Chk_DrCRTotal_SelectAll As CheckBox
    Friend WithEvents Chk_CrOPCb_SelectAll As CheckBox
    Friend WithEvents Chk_ChInOut_SelectAll As CheckBox
    Friend WithEvents Chk_Over_SelectAll As CheckBox
    Friend WithEvents Chk_IndexSheet As CheckBox
    Friend WithEvents Chk_ClEqual As CheckBox
    Friend WithEvents Chk_DR_Equal As CheckBox
    Friend WithEvents GroupBox12 As GroupBox
    Friend WithEvents Chk_AllLedgerGroups As CheckBox
    Friend WithEvents Btn_QuickTip As Button
    Friend WithEvents GroupBox13 As GroupBox
    Friend WithEvents Rb_Display_Flds As RadioButton
    Friend WithEvents Rb_Default As RadioButton
    Friend WithEvents Chk_OPLT0 As CheckBox
    Friend WithEvents Chk_OPGr0 As CheckBox
    Friend WithEvents Chk_CPLT0 As CheckBox
    Friend WithEvents Chk_CPGr0 As CheckBox
End Class
