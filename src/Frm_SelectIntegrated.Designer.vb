Partial Class Frm_SelectIntegrated
    Inherits System.Windows.Forms.Form

    Friend WithEvents Grp_Modules As System.Windows.Forms.GroupBox
    Friend WithEvents rb_Accounting As System.Windows.Forms.RadioButton
    Friend WithEvents rb_Inventories As System.Windows.Forms.RadioButton
    Friend WithEvents Grp_Function As System.Windows.Forms.GroupBox
    Friend WithEvents grp_Templates As System.Windows.Forms.GroupBox
    Friend WithEvents btn_DownloadTemplates As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btn_Help As System.Windows.Forms.Button
    Friend WithEvents rb_ReadyToFill As System.Windows.Forms.RadioButton
    Friend WithEvents rb_SampleData As System.Windows.Forms.RadioButton
    Friend WithEvents Grp_AdditionlModules As System.Windows.Forms.GroupBox
    Friend WithEvents chk_Attendance As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents Label4 As Label
    Friend WithEvents rb_Import As RadioButton
    Friend WithEvents rb_Update As RadioButton
    Friend WithEvents btn_QuickTip As Button
    Friend WithEvents Rb_DeleteLedgers As RadioButton
    Friend WithEvents Rb_ParentsOfLedgers As RadioButton
    Friend WithEvents Rb_DeleteStockItems As RadioButton
    Friend WithEvents Rb_AlterStockGrp4StockItems As RadioButton
End Class
