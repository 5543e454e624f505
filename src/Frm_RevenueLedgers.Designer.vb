<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_RevenueLedgers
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

    Friend WithEvents Chk_TYB_Greater As CheckBox
    Friend WithEvents Chk_PYB_Greater As CheckBox
    Friend WithEvents Chk_PYB_Equal As CheckBox
    Friend WithEvents Chk_AllLedgers As CheckBox
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox10 As GroupBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Rb_Display_Flds As RadioButton
    Friend WithEvents Rb_Default As RadioButton
    Friend WithEvents GroupBox9 As GroupBox
    Friend WithEvents Chk_IndexSheet As CheckBox
    Friend WithEvents Chk_TYBPYB_SelectAll As CheckBox
    Friend WithEvents Chk_OAVCr_SelectAll As CheckBox
    Friend WithEvents Chk_OPCB_SelectAll As CheckBox
    Friend WithEvents Btn_Help As Button
    Friend WithEvents Btn_OK As Button
    Friend WithEvents Btn_Cancel As Button
    Friend WithEvents Chk_SelectAll As CheckBox
    Friend WithEvents GroupBox8 As GroupBox
    Friend WithEvents Btn_QuickTip As Button
    Friend WithEvents Chk_ChINChOut_SelectAll As CheckBox
    Friend WithEvents Chk_TYB_Equal As CheckBox
    Friend WithEvents GroupBox7 As GroupBox
    Friend WithEvents Chk_OpEqual As CheckBox
    Friend WithEvents Chk_OpGreater As CheckBox
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents Chk_COF_Greater As CheckBox
    Friend WithEvents Chk_COF_Equal As CheckBox
    Friend WithEvents Chk_ClEqual As CheckBox
    Friend WithEvents Chk_ClGreater As CheckBox
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents Chk_CIF_Greater As CheckBox
    Friend WithEvents Chk_CIF_Equal As CheckBox
    Friend WithEvents Chk_OAV_Greater As CheckBox
    Friend WithEvents Chk_OAV_Equal As CheckBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents Chk_CrL_Greater As CheckBox
    Friend WithEvents Chk_CrL_Equal As CheckBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Chk_CPLT0 As CheckBox
    Friend WithEvents Chk_CPGr0 As CheckBox
    Friend WithEvents Chk_OPLT0 As CheckBox
    Friend WithEvents Chk_OPGr0 As CheckBox

    Private FinalCond4RevenueLedgers As String = Nothing
End Class
