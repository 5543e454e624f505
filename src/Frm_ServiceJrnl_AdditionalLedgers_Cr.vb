' Declares, as one part of a designer-generated Windows Forms dialog class, the controls for the
' additional ledgers: SGST, cess, discount and numbered ledger entries, each built from
' checkboxes, combo boxes, text boxes and labels, with group boxes that hold Cr and Dr radio
' buttons. It also declares an error provider, a data grid and two pairs of string lists and
' autocomplete collections. All of these are created together with the form instance, so any other
' part of the class can use them without a null check.
Imports System.ComponentModel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_ServiceJrnl_AdditionalLedgers_Cr
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend WithEvents lets methods of this class handle the control's events through Handles
    ''' clauses, and lets other code in the same assembly reach the control directly.
    ''' </summary>
    Friend WithEvents chk_SGSTOption As Windows.Forms.CheckBox
    Friend WithEvents cb_SGSTLedger As Windows.Forms.ComboBox
    Friend WithEvents txt_SGSTLedger As Windows.Forms.TextBox
    ''' <summary>
    ''' Group 5 declares only a Cr radio button, while groups 6, 7 and 8 each declare both a Cr and
    ''' a Dr button.
    ''' </summary>
    Friend WithEvents GroupBox5 As Windows.Forms.GroupBox
    Friend WithEvents RB_Ledger5_Cr As Windows.Forms.RadioButton
    Friend WithEvents chk_CessAsHeader As Windows.Forms.CheckBox
    Friend WithEvents Label13 As Windows.Forms.Label
    Friend WithEvents cb_CessAmt_AdLeg As Windows.Forms.ComboBox
    Friend WithEvents Label20 As Windows.Forms.Label
    Friend WithEvents chk_OthersOption As Windows.Forms.CheckBox
    Friend WithEvents cb_CessLedger As Windows.Forms.ComboBox
    Friend WithEvents txt_CessLedger As Windows.Forms.TextBox
    Friend WithEvents GroupBox6 As Windows.Forms.GroupBox
    Friend WithEvents RB_Ledger6_Cr As Windows.Forms.RadioButton
    Friend WithEvents RB_Ledger6_Dr As Windows.Forms.RadioButton
    Friend WithEvents chk_discountAsHeader As Windows.Forms.CheckBox
    Friend WithEvents Label74 As Windows.Forms.Label
    Friend WithEvents Label75 As Windows.Forms.Label
    Friend WithEvents chk_discountOption As Windows.Forms.CheckBox
    Friend WithEvents cb_discountAmt_AdLeg As Windows.Forms.ComboBox
    Friend WithEvents cb_discountLedger As Windows.Forms.ComboBox
    Friend WithEvents txt_DiscountLedger As Windows.Forms.TextBox
    Friend WithEvents GroupBox7 As Windows.Forms.GroupBox
    Friend WithEvents RB_Ledger7_Cr As Windows.Forms.RadioButton
    Friend WithEvents RB_Ledger7_Dr As Windows.Forms.RadioButton
    Friend WithEvents Chk_LedgerNameAmt1 As Windows.Forms.CheckBox
    Friend WithEvents Label2 As Windows.Forms.Label
    Friend WithEvents Label4 As Windows.Forms.Label
    Friend WithEvents Chk_LedgerName1 As Windows.Forms.CheckBox
    Friend WithEvents Cbo_LedgerNameAmt1 As Windows.Forms.ComboBox
    Friend WithEvents Cbo_LedgerName1 As Windows.Forms.ComboBox
    Friend WithEvents Txt_LedgerName1 As Windows.Forms.TextBox
    Friend WithEvents GroupBox8 As Windows.Forms.GroupBox
    Friend WithEvents RB_Ledger8_Cr As Windows.Forms.RadioButton
    Friend WithEvents RB_Ledger8_Dr As Windows.Forms.RadioButton
    Friend WithEvents Chk_LedgerNameAmt2 As Windows.Forms.CheckBox
    Friend WithEvents Label5 As Windows.Forms.Label
    Friend WithEvents Label6 As Windows.Forms.Label
    Friend WithEvents Txt_LedgerName2 As Windows.Forms.TextBox
    Friend WithEvents GroupBox9 As Windows.Forms.GroupBox
    Friend WithEvents Label14 As Windows.Forms.Label
    Friend WithEvents Chk_LedgerName3 As Windows.Forms.CheckBox
    Friend WithEvents Cbo_LedgerNameAmt3 As Windows.Forms.ComboBox
    Friend WithEvents Cbo_LedgerName3 As Windows.Forms.ComboBox
    Friend WithEvents Txt_LedgerName3 As Windows.Forms.TextBox
    ''' <summary>
    ''' An ErrorProvider shows an icon beside whichever control is passed to SetError with a
    ''' non-empty message.
    ''' </summary>
    Friend WithEvents ErrorProvider1 As Windows.Forms.ErrorProvider
    Friend WithEvents dgv_MutlipleColumnsEntry As Windows.Forms.DataGridView
    Friend WithEvents Label21 As Windows.Forms.Label

    ''' <summary>
    ''' The list and collection fields below are initialized with the form, so they start empty
    ''' rather than Nothing; an AutoCompleteStringCollection can serve as a TextBox or ComboBox
    ''' AutoCompleteCustomSource.
    ''' </summary>
    Private lst As New List(Of String)()
    Private MySource As New AutoCompleteStringCollection()
    Private lst1 As New List(Of String)()
    Private MySource1 As New AutoCompleteStringCollection()

End Class
