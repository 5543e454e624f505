<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_GroupSummary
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
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents Btn_Help As System.Windows.Forms.Button
    Friend WithEvents Btn_Ok As System.Windows.Forms.Button
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Chk_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_SelectAll1 As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_SelectAll2 As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_SelectAll3 As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_SelectAll4 As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_IndexSheet As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_TYB_Equal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_TYB_Greater As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_TYB_All As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_PYB_Equal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_PYB_Greater As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_PYB_All As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Op_Equal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Op_Greater As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Op_All As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Cb_Equal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Cb_Greater As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Cb_All As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CT_Equal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CT_Greater As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CT_All As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_DT_Equal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_DT_Greater As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_DT_All As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_DOB_Equal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_DOB_Greater As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_DOB_All As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_DCB_Equal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_DCB_Greater As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_DCB_All As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_COB_Equal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_COB_Greater As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_COB_All As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CCB_Equal As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CCB_Greater As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CCB_All As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_AllSelection As System.Windows.Forms.CheckBox
End Class
