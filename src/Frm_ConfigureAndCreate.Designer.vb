<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_ConfigureAndCreate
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

    Friend WithEvents TabControl1 As CustomTabControl
    Friend WithEvents Tab_CombineColumns As TabPage
    Friend WithEvents Tab_RenameColumns As TabPage
    Friend WithEvents Tab_TotalMultipleColumns As TabPage
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Tab_TotalMultipleRows As TabPage
    Friend WithEvents Tab_DeleteColumns As TabPage
    Friend WithEvents chk_CombineColumns As CheckBox
    Friend WithEvents chk_RenameColumns As CheckBox
    Friend WithEvents chk_TotalMultipleColumns As CheckBox
    Friend WithEvents chk_TotalMutipleRows As CheckBox
    Friend WithEvents chk_DeleteSelectedColumns As CheckBox
    Friend WithEvents chk_RemoveColumnsWithBlankRows As CheckBox
    Friend WithEvents chk_RemoveBlanRowsWithNoVAlues As CheckBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents grp_CombineColumnNames As GroupBox
    Friend WithEvents dgv_combineColumns As DataGridView
    Friend WithEvents ColumnNames As DataGridViewTextBoxColumn
    Friend WithEvents Delimiter As DataGridViewTextBoxColumn
    Friend WithEvents NewColumnName As DataGridViewTextBoxColumn
    Friend WithEvents OtherDelim As DataGridViewTextBoxColumn
    Friend WithEvents txt_others As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents cb_CombineWith As ComboBox
    Friend WithEvents btn_CombineColumnsNew As Button
    Friend WithEvents txt_ColumnName As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents chkl_selectColumnstoCombine As CheckedListBox
    Friend WithEvents grp_RenameColumns As GroupBox
    Friend WithEvents dgv_renameColumns As DataGridView
    Friend WithEvents RenameColumn As DataGridViewTextBoxColumn
    Friend WithEvents Chkl_rowIndex As DataGridViewTextBoxColumn
    Friend WithEvents ColumnName As DataGridViewTextBoxColumn
    Friend WithEvents chkl_RenameColumns As CheckedListBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents grp_TotalColumns As GroupBox
    Friend WithEvents Label8 As Label
    Friend WithEvents txt_TotalColName As TextBox
    Friend WithEvents btn_NextColumnToAdd As Button
    Friend WithEvents Label6 As Label
    Friend WithEvents chkl_TotalColumns As CheckedListBox
    Friend WithEvents grp_TotalMultipleRows As GroupBox
    Friend WithEvents dgv_TotalMultipleRows As DataGridView
    Friend WithEvents NewColumnName1 As DataGridViewTextBoxColumn
    Friend WithEvents ColumnName1 As DataGridViewTextBoxColumn
    Friend WithEvents ChklIndex As DataGridViewTextBoxColumn
    Friend WithEvents Label11 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents chkl_ColumnsToBeAdded As CheckedListBox
    Friend WithEvents cb_SumRowsBasedOn As ComboBox
    Friend WithEvents Label9 As Label
    Friend WithEvents chkl_DeleteSelectedColumns As CheckedListBox
    Friend WithEvents btn_Cancel As Button
    Friend WithEvents Btn_Ok As Button
    Friend WithEvents btn_SaveConfiguration As Button
    Friend WithEvents Button5 As Button
    Friend WithEvents chk_SelectAllCombineColumns As CheckBox
    Friend WithEvents chk_DeleteCombinedColumns As CheckBox
    Friend WithEvents chk_DeleteColumnAddedColumns As CheckBox
    Friend WithEvents chkl_DeleteColumnAddedRows As CheckBox
    Friend WithEvents chk_FixDateWithCorrectFormat As CheckBox
    Friend WithEvents Tab_FixDate As TabPage
    Friend WithEvents Label12 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents chkl_DateColumnsToBeFixed As CheckedListBox
    Friend WithEvents txt_SettingsType As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents cb_settingsType As ComboBox
    Friend WithEvents Label15 As Label
    Friend WithEvents dgv_TotalMultipleColumns As DataGridView
    Friend WithEvents ColNamesTotalMultipleCols As DataGridViewTextBoxColumn
    Friend WithEvents NewColNameMultipleCols As DataGridViewTextBoxColumn

    ' Create a list to hold the column names marked for deletion
    Private columnsToDelete As New List(Of String)
End Class
