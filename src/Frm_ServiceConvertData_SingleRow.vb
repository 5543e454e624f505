' Holds the control and state fields of a Windows Forms form. The form has combo boxes for the
' debit and credit party name and amount, paired single or multiple radio options, add buttons,
' and a grid whose columns cover voucher, party, tax, cost and bill details. Each control is
' declared WithEvents, so Handles clauses can bind event handlers to it.
Imports System.Data.OleDb
Imports System.Linq.Expressions
Imports Microsoft.Office.Interop
Imports Excel = Microsoft.Office.Interop.Excel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_ServiceConvertData_SingleRow
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because of WithEvents, assigning a new button to this field moves every Handles-bound
    ''' handler to the new instance.
    ''' </summary>
    Friend WithEvents btn_SerJVDr_Add As Button
    Friend WithEvents Label18 As Label
    ''' <summary>
    ''' The single and multiple debit options exclude each other only through sharing a container,
    ''' and the same holds for the credit pair.
    ''' </summary>
    Friend WithEvents rb_MultipleDebit As RadioButton
    Friend WithEvents rb_SingleDebit As RadioButton
    ''' <summary>
    ''' This combo box and cb_DrAmt make up the debit side's inputs, and cb_CrPartyName and cb_CrAmt
    ''' mirror them for credit.
    ''' </summary>
    Friend WithEvents cb_DrPartyName As ComboBox
    Friend WithEvents Label19 As Label
    Friend WithEvents cb_DrAmt As ComboBox
    Friend WithEvents Label20 As Label
    Friend WithEvents GroupBox11 As GroupBox
    ''' <summary>
    ''' This is the only checkbox declared here, and its name ties it to the credit side.
    ''' </summary>
    Friend WithEvents Chk_AdditionalLedgers_Cr As CheckBox
    Friend WithEvents btn_SerJVCr_Add As Button
    Friend WithEvents Label21 As Label
    Friend WithEvents rb_MultipleCredit As RadioButton
    Friend WithEvents rb_SingleCredit As RadioButton
    Friend WithEvents cb_CrPartyName As ComboBox
    Friend WithEvents Label22 As Label
    Friend WithEvents cb_CrAmt As ComboBox
    Friend WithEvents Label23 As Label
    ''' <summary>
    ''' These column fields are maintained by the Windows Forms designer for a class marked
    ''' DesignerGenerated. Edit them through the designer so each declaration stays matched with the
    ''' setup it generates.
    ''' </summary>
    Friend WithEvents SlNo As DataGridViewTextBoxColumn
    Friend WithEvents TrDate As DataGridViewTextBoxColumn
    Friend WithEvents VchrNo As DataGridViewTextBoxColumn
    Friend WithEvents VchrType As DataGridViewTextBoxColumn
    Friend WithEvents CorrespondingLedgerName As DataGridViewTextBoxColumn
    Friend WithEvents PartyName As DataGridViewTextBoxColumn
    Friend WithEvents DebitAmt As DataGridViewTextBoxColumn
    Friend WithEvents CreditAmt As DataGridViewTextBoxColumn
    Friend WithEvents Desc As DataGridViewTextBoxColumn
    Friend WithEvents TransType As DataGridViewTextBoxColumn
    Friend WithEvents ValueDate As DataGridViewTextBoxColumn
    Friend WithEvents Chno As DataGridViewTextBoxColumn
    Friend WithEvents PartyLedgerName As DataGridViewTextBoxColumn
    Friend WithEvents BuyerName As DataGridViewTextBoxColumn
    Friend WithEvents InvoiceNo As DataGridViewTextBoxColumn
    Friend WithEvents EnteredBy As DataGridViewTextBoxColumn
    Friend WithEvents BillDueDate As DataGridViewTextBoxColumn
    Friend WithEvents GSTIN As DataGridViewTextBoxColumn
    Friend WithEvents GSTRegType As DataGridViewTextBoxColumn
    Friend WithEvents PAN As DataGridViewTextBoxColumn
    Friend WithEvents VATTinNo As DataGridViewTextBoxColumn
    Friend WithEvents CSTNo As DataGridViewTextBoxColumn
    Friend WithEvents Address1 As DataGridViewTextBoxColumn
    Friend WithEvents Country As DataGridViewTextBoxColumn
    Friend WithEvents StateName As DataGridViewTextBoxColumn
    Friend WithEvents PlaceofSupply As DataGridViewTextBoxColumn
    Friend WithEvents CostCategory As DataGridViewTextBoxColumn
    Friend WithEvents CostCentre As DataGridViewTextBoxColumn
    Friend WithEvents CCDebit As DataGridViewTextBoxColumn
    Friend WithEvents CCCredit As DataGridViewTextBoxColumn
    Friend WithEvents BillType As DataGridViewTextBoxColumn
    Friend WithEvents BillRefName As DataGridViewTextBoxColumn
    Friend WithEvents BWDebit As DataGridViewTextBoxColumn
    Friend WithEvents BWCredit As DataGridViewTextBoxColumn
    Friend WithEvents BillCreditPeriod As DataGridViewTextBoxColumn
    Friend WithEvents GroupBox16 As GroupBox
    ''' <summary>
    ''' Like the debit and credit pairs, these two options clear each other automatically only while
    ''' they sit in the same container.
    ''' </summary>
    Friend WithEvents RB_VoucherType As RadioButton
    Friend WithEvents RB_VoucherType_Column As RadioButton
    Friend WithEvents GroupBox15 As GroupBox
    ''' <summary>
    ''' The date pair follows the same rule, so moving one of its options to another container lets
    ''' both be checked at once.
    ''' </summary>
    Friend WithEvents RB_Date As RadioButton
    Friend WithEvents RB_Date_ColumnName As RadioButton

    ''' <summary>
    ''' Public exposes this field to code outside the form, while the fields declared with Dim below
    ''' are private to the class.
    ''' </summary>
    Public savePAth As String
    Dim actWorksheet As String
    Public fileNAme As String
    Dim dirName As String
    ''' <summary>
    ''' The three voucher number strings stay Nothing until assigned, so code must check for Nothing
    ''' before it appends to or compares them.
    ''' </summary>
    Dim PaymentVchNo As String
    Dim ReceiptVchNo As String
    Dim ContraVchNo As String
End Class
