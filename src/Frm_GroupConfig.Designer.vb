<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Frm_GroupConfig
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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

    Friend WithEvents Chk_ISL_No As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_IReser_No As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_IReser_Yes As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_IR_No As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_IR_Yes As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_IndexSheet As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_AGP_No As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_AGP_Yes As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ISLR_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_IHCC_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_IHBW_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Btn_Help As System.Windows.Forms.Button
    Friend WithEvents Btn_OK As System.Windows.Forms.Button
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Chk_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_ISL_Yes As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_IRAGP_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_IBWO_Yes As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_IBWO_No As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_HCC_No As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_HCC_Yes As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_HBW_Yes As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_HBW_No As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_ICCO_No As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ICCO_Yes As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_IDPTNB_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_IDP_No As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_IDP_Yes As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_TNB_No As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_TNB_Yes As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_AllGroupConfig As System.Windows.Forms.CheckBox
    Friend WithEvents Btn_QuickTip As Button
    Friend WithEvents GroupBox13 As GroupBox
    Friend WithEvents Rb_Display_Flds As RadioButton
    Friend WithEvents Rb_Default As RadioButton
End Class
