' Declares the controls and form-level fields of a Windows Forms form, marked as
' designer-generated. Two parallel sets of option controls are declared, one with the suffix
' MW1_Bank and one with MW2_Cash. Each set has a checked list, a select-all box, all-or-specific
' radio buttons, a year text box and display check boxes. A data grid with ten text columns
' follows. All controls are declared WithEvents, so event handlers elsewhere in the partial class
' can bind to them with Handles clauses. The Imports of System.IO.Path, a class, lets its shared
' members be called without qualification.
Imports System.IO.Path
Imports System.Data.OleDb

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_CashBankTransation
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Chk_Grpledger_MW_CashBank As System.Windows.Forms.CheckedListBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' This bank set mirrors the cash set declared further down control for control, so a change to
    ''' one set's behaviour likely has a counterpart in the other.
    ''' </summary>
    Friend WithEvents Chk_Grpledger_MW1_Bank As System.Windows.Forms.CheckedListBox
    Friend WithEvents Chk_SelectAll_MW1_Bank As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' The Specific and All radio buttons form a pair; WinForms keeps only one checked among radio
    ''' buttons that share the same parent container.
    ''' </summary>
    Friend WithEvents Rb_SL_Specific_MW1_Bank As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_SL_All_MW1_Bank As System.Windows.Forms.RadioButton
    Friend WithEvents Grp_Period_MW1 As System.Windows.Forms.GroupBox
    Friend WithEvents Txt_FinYear_MW1_Bank As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Chk_ShowNarrations_MW1_Bank As System.Windows.Forms.CheckBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Chk_PartyLedName_MW1_Bank As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Trans_PriGrp_MW1_Bank As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Trans_Parent_MW1_Bank As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_Grpledger_MW2_Cash As System.Windows.Forms.CheckedListBox
    Friend WithEvents Chk_SelectAll_MW2_Cash As System.Windows.Forms.CheckBox
    Friend WithEvents Rb_SL_Specific_MW2_Cash As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_SL_All_MW2_Cash As System.Windows.Forms.RadioButton
    Friend WithEvents Grp_Period_MW2 As System.Windows.Forms.GroupBox
    Friend WithEvents Txt_FinYear_MW2_Cash As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Chk_ShowNarrations_MW2_Cash As System.Windows.Forms.CheckBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Chk_PartyLedName_MW2_Cash As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Trans_PriGrp_MW2_Cash As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Trans_Parent_MW2_Cash As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' The ten text box columns declared next belong to this grid's column collection.
    ''' </summary>
    Friend WithEvents DGV_CashAndBank As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn55 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn56 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn57 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn58 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn59 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn60 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn61 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn62 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn63 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn64 As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' Dim at class level makes these fields Private to the form instance. They keep their values
    ''' between calls and are shared by every method of the partial class. Strings start as Nothing
    ''' and numbers as zero until assigned.
    ''' </summary>
    Dim DB_ConsolidateShtName As String
    Dim DB_AppendFilesShtName As String
    Dim ShtReadyToAddStatus As String

    Dim Mon_Year As String
    Dim FinYearStarting As Integer
    Dim FinYearEnding As Integer

    Dim MonEndYear As Integer

    Dim Trans_Deleted_ShtName1 As String
    Dim Validation As String
    Dim Deleted_ShtName1 As String
    Dim LedgerName1 As String
    Dim TrendLine_SheetName As String

    Dim msoffice As String


    Dim LedgersListName As String
    Dim c_n As Integer
    Dim d_n As Integer
    Dim debitCol As String
    Dim creditCol As String
    Dim column As Integer
    Dim MinusCol As Integer
    Dim OtherCol As Integer
    Dim FldName As String
    ''' <summary>
    ''' Declared Long rather than Integer, so it can count beyond the Integer range.
    ''' </summary>
    Dim row As Long
    Dim Org_ShtName As String
    Dim TblName As String
    Dim SheetFileName As String
    Dim Result As String
    Dim Ledger As String
    Dim LedgerName As String
    Dim EndDate1 As String
    Dim StartDate1 As String
    Dim Result1 As String
    Dim GroupByFld As String
    ''' <summary>
    ''' Typed Object, so it holds whatever value is assigned, including DBNull from a data reader;
    ''' using it as a number needs an explicit conversion.
    ''' </summary>
    Dim CntValue As Object
End Class
