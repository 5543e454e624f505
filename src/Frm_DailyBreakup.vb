' Declares the controls and a few private string fields for one part of a partial Windows Forms
' form. The controls include a date picker, a radio button, a results grid, several filter groups
' and a row of buttons. Every control is Friend WithEvents, so handlers in any part of the class
' can attach through Handles clauses.
Imports System.ComponentModel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_DailyBreakup
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Dtp_StartDate_Inv_New As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Rb_Inv_CustomYr_New As System.Windows.Forms.RadioButton
    Friend WithEvents Grp_Inv_Contains_New As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' The grid holds seven text-box columns, declared on the next lines, whose order and setup are
    ''' fixed elsewhere in the class.
    ''' </summary>
    Friend WithEvents DGV_StockItem_Extract As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Btn_Inv_Show_New As System.Windows.Forms.Button
    Friend WithEvents Txt_Inv_Contains_New As System.Windows.Forms.TextBox
    Friend WithEvents Chk_Inv_ContainsSelectAll_New As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Each filter group pairs a checked list box with a select-all check box. Category, group and
    ''' stock item also get a combo box, while parent does not.
    ''' </summary>
    Friend WithEvents Chlb_Inv_Contains_New As System.Windows.Forms.CheckedListBox
    Friend WithEvents Grp_inv_Category_New As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_Inv_CategorySelectAll_New As System.Windows.Forms.CheckBox
    Friend WithEvents Chlb_Inv_Category_New As System.Windows.Forms.CheckedListBox
    Friend WithEvents Cbo_Inv_Category_New As System.Windows.Forms.ComboBox
    Friend WithEvents Grp_Inv_Group_New As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_Inv_GroupSelectAll_New As System.Windows.Forms.CheckBox
    Friend WithEvents Chlb_Inv_Groups_New As System.Windows.Forms.CheckedListBox
    Friend WithEvents Cbo_Inv_Group_New As System.Windows.Forms.ComboBox
    Friend WithEvents Grp_Inv_Parent_New As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_Inv_ParentSelectAll_New As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' The parent group has only a select-all box and a checked list, with no combo box beside it.
    ''' </summary>
    Friend WithEvents Chlb_Inv_Parent_New As System.Windows.Forms.CheckedListBox
    Friend WithEvents Grp_Inv_StockItem_New As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_Inv_StockItemSelectAll_New As System.Windows.Forms.CheckBox
    Friend WithEvents Chlb_inv_StockItem_New As System.Windows.Forms.CheckedListBox
    Friend WithEvents Cbo_Inv_StockItem_New As System.Windows.Forms.ComboBox
    Friend WithEvents Btn_QuickTip As System.Windows.Forms.Button
    Friend WithEvents Btn_OK As System.Windows.Forms.Button
    Friend WithEvents Btn_Help As System.Windows.Forms.Button
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button

    ''' <summary>
    ''' Class-level Dim fields are Private and hold Nothing until some code assigns them, so readers
    ''' must allow for an unset value.
    ''' </summary>
    Dim Selected_Item As String
    Dim ContainsLedger As String

    ''' <summary>
    ''' Dates are kept here as String, not DateTime, and nothing in this part converts or validates
    ''' them.
    ''' </summary>
    Dim StartDate1 As String
    Dim EndDate1 As String
    
    Dim StartingDate As String
    
    Dim ActSheetName As String
    
End Class
