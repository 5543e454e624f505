' A designer-generated partial Windows Forms form whose part here holds only its controls and
' per-instance state. These are an error provider, a folder browser dialog, three data grid views
' with text-box columns, a group box, three radio buttons, two rich text boxes, two date pickers
' and a block of private string fields. Every control is declared Friend WithEvents, so methods in
' other parts of the same class can attach handlers with Handles clauses, and the string fields
' are shared by all methods of the class for one form instance.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_ConsolidateLedgers
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Typed as the IContainer interface and never assigned here, so it stays Nothing until other
    ''' code of the class sets it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Because the field is WithEvents, assigning a new object to it moves any Handles-clause
    ''' handlers to that object and detaches them from the old one; the same holds for each control
    ''' field below.
    ''' </summary>
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents DGV_DisplayExt As System.Windows.Forms.DataGridView
    Friend WithEvents Dgv_NoRecordLedger As System.Windows.Forms.DataGridView
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn36 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn37 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn38 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn39 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn40 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn41 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn43 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn53 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn54 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_DayBookVouchers As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_LedgerVoucher As System.Windows.Forms.RadioButton
    Friend WithEvents DGV_LedVch_Summary As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Declared with the short RichTextBox name, so it relies on a namespace import rather than the
    ''' full System.Windows.Forms name used on the other fields.
    ''' </summary>
    Friend WithEvents RTxt_XML As RichTextBox
    Friend WithEvents RTxt_XML1 As RichTextBox
    Friend WithEvents Input_EndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Input_StrDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents DataGridViewTextBoxColumn34 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn44 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn35 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn45 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn46 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn47 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn48 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Rb_Revenue As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' Each String field starts as Nothing for a new form instance, and VB's = operator treats
    ''' Nothing and an empty string as equal, so a check against "" also catches an unset field.
    ''' </summary>
    Private SelectedLedgerName As String
    Private Validation As String
    ''' <summary>
    ''' StartDate1 and EndDate1 are strings, not dates, so ordering or comparing them is textual
    ''' unless they are parsed first.
    ''' </summary>
    Private StartDate1 As String
    Private EndDate1 As String
    Private ShtPrefix As String
    Private Active_CompanyName As String
    Private SheetFileName As String
    Private LedgerName As String
    Private LedgerName1 As String
    Private LedgerName2 As String
    Private NewWorkbook As String
    Private Tr_Bal As String
    Private Tr_Led As String
    Private Org As String
    Private Ledger As String
    Private ContainsLedger As String
End Class
