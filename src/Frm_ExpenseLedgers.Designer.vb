<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_ExpenseLedgers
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

    Friend WithEvents Chk_CC_No As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_IndexSheet As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_TDSEAll_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_BWCC_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_TYQB_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_OPCB_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Btn_Help As System.Windows.Forms.Button
    Friend WithEvents Btn_OK As System.Windows.Forms.Button
    Friend WithEvents Chk_TYB_Greater As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_TYB_Equal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_QB_Greater As System.Windows.Forms.CheckBox
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Chk_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_QB_Equal As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_AllExpenseLedgers As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CC_Yes As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_OpEqual As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_OpGreater As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_ClEqual As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ClGreater As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_BW_No As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_BW_Yes As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_TDS_Yes As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_TDS_No As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_BW_Both As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CC_Both As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_TDS_Both As System.Windows.Forms.CheckBox
    Friend WithEvents Btn_QuickTip As System.Windows.Forms.Button
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_Display_Flds As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Default As System.Windows.Forms.RadioButton
    Friend WithEvents Chk_OPLT0 As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_OPGr0 As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CPLT0 As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CPGr0 As System.Windows.Forms.CheckBox
End Class
