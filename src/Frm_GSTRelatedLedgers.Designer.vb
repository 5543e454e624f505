<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_GSTRelatedLedgers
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

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents GroupBox7 As GroupBox
    Friend WithEvents GroupBox9 As GroupBox
    Friend WithEvents Chk_SelectAll1 As CheckBox
    Friend WithEvents Chk_SelectAll2 As CheckBox
    Friend WithEvents Chk_SelectAll3 As CheckBox
    Friend WithEvents Chk_SelectAll4 As CheckBox
    Friend WithEvents Chk_SelectAll As CheckBox
    Friend WithEvents Chk_IndexSheet As CheckBox
    Friend WithEvents Btn_Help As Button
    Friend WithEvents Btn_Ok As Button
    Friend WithEvents Btn_Cancel As Button
    Friend WithEvents Chk_PG_All As CheckBox
    Friend WithEvents Chk_PG_No As CheckBox
    Friend WithEvents Chk_PG_Yes As CheckBox
    Friend WithEvents Chk_GT_All As CheckBox
    Friend WithEvents Chk_GT_No As CheckBox
    Friend WithEvents Chk_GT_Yes As CheckBox
    Friend WithEvents Chk_PGSTIN_All As CheckBox
    Friend WithEvents Chk_PGSTIN_No As CheckBox
    Friend WithEvents Chk_PGSTIN_Yes As CheckBox
    Friend WithEvents Chk_S_All As CheckBox
    Friend WithEvents Chk_S_No As CheckBox
    Friend WithEvents Chk_S_Yes As CheckBox
    Friend WithEvents Chk_GDH_All As CheckBox
    Friend WithEvents Chk_GDH_No As CheckBox
    Friend WithEvents Chk_GDH_Yes As CheckBox
    Friend WithEvents Chk_BT_All As CheckBox
    Friend WithEvents Chk_BT_No As CheckBox
    Friend WithEvents Chk_BT_Yes As CheckBox
    Friend WithEvents Chk_TOS_All As CheckBox
    Friend WithEvents Chk_TOS_No As CheckBox
    Friend WithEvents Chk_TOS_Yes As CheckBox
    Friend WithEvents Chk_NOS_All As CheckBox
    Friend WithEvents Chk_NOS_No As CheckBox
    Friend WithEvents Chk_NOS_Yes As CheckBox
    Friend WithEvents GroupBox11 As GroupBox
    Friend WithEvents btn_SelectFields As Button
    Friend WithEvents txt_SelectedFields As TextBox
    Friend WithEvents Btn_QuickTip As Button
End Class
