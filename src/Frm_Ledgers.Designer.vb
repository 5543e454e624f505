<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_Ledgers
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

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_OpEqual As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_OpGreater As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_ClEqual As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ClGreater As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Btn_OK As System.Windows.Forms.Button
    Friend WithEvents Btn_Help As System.Windows.Forms.Button
    Friend WithEvents Chk_OAV_Greater As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_OAV_Equal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CrL_Greater As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CrL_Equal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CIF_Greater As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CIF_Equal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_COF_Greater As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_COF_Equal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_TYB_Greater As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_TYB_Equal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_PYB_Greater As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_PYB_Equal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_OPCB_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_OAVCr_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ChINChOut_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_TYBPYB_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_IndexSheet As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_AllLedgers As System.Windows.Forms.CheckBox
    Friend WithEvents Btn_QuickTip As System.Windows.Forms.Button
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Rb_Display_Flds As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Default As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Chk_OPLT0 As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_OPGr0 As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CPLT0 As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CPGr0 As System.Windows.Forms.CheckBox
End Class
