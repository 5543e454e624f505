' Holds the control fields for a Windows Forms dialog that the designer builds, plus a few list
' and autocomplete fields kept beside them. Apart from one lone combo box, the controls come in
' four sets of the same shape. Declaring them WithEvents lets other parts of this partial class
' handle their events with Handles clauses.
Imports WINCER_PF
Imports WINCER_PF.FolderFunctions

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_AdditionalLedgers
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cb_discountLedger As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Each set is a group box, a Cr and Dr radio pair, two check boxes, two labels, two combo
    ''' boxes and a text box. Group box and radio suffixes run 7 to 10, while check box, combo and
    ''' text box suffixes run 1 to 4, so set 1 pairs with GroupBox7.
    ''' </summary>
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents RB_Ledger7_Cr As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Ledger7_Dr As System.Windows.Forms.RadioButton
    Friend WithEvents Chk_LedgerNameAmt1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Chk_LedgerName1 As System.Windows.Forms.CheckBox
    Friend WithEvents Cbo_LedgerNameAmt1 As System.Windows.Forms.ComboBox
    Friend WithEvents Txt_LedgerName1 As System.Windows.Forms.TextBox
    Friend WithEvents Cbo_LedgerName1 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents RB_Ledger8_Cr As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Ledger8_Dr As System.Windows.Forms.RadioButton
    Friend WithEvents Chk_LedgerNameAmt2 As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Chk_LedgerName2 As System.Windows.Forms.CheckBox
    Friend WithEvents Cbo_LedgerNameAmt2 As System.Windows.Forms.ComboBox
    Friend WithEvents Txt_LedgerName2 As System.Windows.Forms.TextBox
    Friend WithEvents Cbo_LedgerName2 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents RB_Ledger9_Cr As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Ledger9_Dr As System.Windows.Forms.RadioButton
    Friend WithEvents Chk_LedgerNameAmt3 As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Chk_LedgerName3 As System.Windows.Forms.CheckBox
    Friend WithEvents Cbo_LedgerNameAmt3 As System.Windows.Forms.ComboBox
    Friend WithEvents Txt_LedgerName3 As System.Windows.Forms.TextBox
    Friend WithEvents Cbo_LedgerName3 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents RB_Ledger10_Cr As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Ledger10_Dr As System.Windows.Forms.RadioButton
    Friend WithEvents Chk_LedgerNameAmt4 As System.Windows.Forms.CheckBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Chk_LedgerName4 As System.Windows.Forms.CheckBox
    Friend WithEvents Cbo_LedgerNameAmt4 As System.Windows.Forms.ComboBox
    Friend WithEvents Txt_LedgerName4 As System.Windows.Forms.TextBox
    Friend WithEvents Cbo_LedgerName4 As System.Windows.Forms.ComboBox
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Btn_OK As System.Windows.Forms.Button
    ''' <summary>
    ''' Friend access lets other code in the same assembly reach the grid directly as well as the
    ''' form's own code.
    ''' </summary>
    Friend WithEvents dgv_MutlipleColumnsEntry As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Declared without WithEvents, so no Handles clause can bind to its events.
    ''' </summary>
    Friend WithEvents ErrorProvider1 As ErrorProvider

    ''' <summary>
    ''' Declared without New, so lst and MySource stay Nothing until some code assigns them, and
    ''' reading them earlier throws NullReferenceException.
    ''' </summary>
    Dim lst As List(Of String)

    Dim MySource As AutoCompleteStringCollection

    ''' <summary>
    ''' Unlike lst and MySource, these two are created with each form instance, so they start empty
    ''' rather than Nothing.
    ''' </summary>
    Dim lst1 As New List(Of String)()
    Dim MySource1 As New AutoCompleteStringCollection()
End Class
