<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_TemplateForConvertData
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
    Friend WithEvents rb_RctPmt As System.Windows.Forms.RadioButton
    Friend WithEvents rb_Salaries As System.Windows.Forms.RadioButton
    Friend WithEvents rb_Services As System.Windows.Forms.RadioButton
    Friend WithEvents rb_Purchase As System.Windows.Forms.RadioButton
    Friend WithEvents rb_Sales As System.Windows.Forms.RadioButton
    Friend WithEvents rb_Bank As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Grp_Bank As System.Windows.Forms.GroupBox
    Friend WithEvents rb_DebitCreditCol As System.Windows.Forms.RadioButton
    Friend WithEvents rb_SingleAmountCol As System.Windows.Forms.RadioButton
    Friend WithEvents rb_Pymt As System.Windows.Forms.RadioButton
    Friend WithEvents rb_Rct As System.Windows.Forms.RadioButton
    Friend WithEvents rb_RctPymt As System.Windows.Forms.RadioButton
    Friend WithEvents grp_salesPurchase As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_MultiCols As System.Windows.Forms.RadioButton
    Friend WithEvents rb_MultiRows As System.Windows.Forms.RadioButton
    Friend WithEvents rb_SingleRateCol As System.Windows.Forms.RadioButton
    Friend WithEvents Btn_Open As System.Windows.Forms.Button
    Friend WithEvents Btn_Close As System.Windows.Forms.Button
    Friend WithEvents grp_RctPymt As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents rb_ReadyToFill As System.Windows.Forms.RadioButton
    Friend WithEvents rb_SampleData As System.Windows.Forms.RadioButton
    Friend WithEvents Btn_Download As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents rb_MultuRateCol As System.Windows.Forms.RadioButton
    Friend WithEvents Btn_Help As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents rb_MapData As System.Windows.Forms.RadioButton
    Friend WithEvents Btn_QuickTip As System.Windows.Forms.Button
    Friend WithEvents grp_Services As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents rb_Format3 As System.Windows.Forms.RadioButton
    Friend WithEvents rb_Format2 As System.Windows.Forms.RadioButton
    Friend WithEvents rb_Format1 As System.Windows.Forms.RadioButton
    Friend WithEvents rb_Purchase_Returns As System.Windows.Forms.RadioButton
    Friend WithEvents rb_SalesReturns As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Sales_Purchase As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Sales_Return As System.Windows.Forms.RadioButton
    Friend WithEvents RB_JVwithAddLedger As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Dr_Cr_InSingleRow As System.Windows.Forms.RadioButton
    Friend WithEvents RB_BnkStmt_MultipleOpt As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_DebitNote As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_ReceiptNote As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_DeliveryNote As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_CreditNote As System.Windows.Forms.RadioButton
End Class
