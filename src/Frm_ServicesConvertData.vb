' Declares the controls of a Windows Forms dialog as fields: labels, buttons, radio buttons, check
' boxes, combo boxes, date pickers, a round-off text box and the text columns of a data grid. It
' also holds three plain fields: a directory name, a list of column names and a stored integer.
' Every control field is WithEvents, so methods of this class can bind to its events through
' Handles clauses. The fields hold Nothing until a control is created and assigned to them, so
' reading one before that throws on member access.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.ComponentModel
Imports System.Threading
Imports System.Windows.Forms.Ribbon
Imports System.Windows.Forms.ToolBar
Imports T_CAAT.Enum_Notes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_ServicesConvertData
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Label10 is Private, unlike the Friend fields above it, so only code inside this class can
    ''' reach it. The same holds for every other Private field in this list.
    ''' </summary>
    Private WithEvents Label10 As Label
    ''' <summary>
    ''' Assigning a new Label to a WithEvents field moves any Handles bindings from the old object
    ''' to the new one, so replacing a control at run time keeps its handlers.
    ''' </summary>
    Private WithEvents Label60 As Label
    Private WithEvents Label61 As Label
    Private WithEvents Label62 As Label
    Private WithEvents Label63 As Label
    Private WithEvents Label64 As Label
    Private WithEvents Label19 As Label
    Private WithEvents Label20 As Label
    Private WithEvents Label21 As Label
    Private WithEvents Label46 As Label
    Private WithEvents Label54 As Label
    Private WithEvents Label57 As Label
    Private WithEvents Label58 As Label
    Private WithEvents Label59 As Label
    Private WithEvents Label48 As Label
    Private WithEvents Label49 As Label
    Private WithEvents Label50 As Label
    Private WithEvents Label52 As Label
    Private WithEvents Label53 As Label
    Private WithEvents Label51 As Label
    Private WithEvents Label26 As Label
    Private WithEvents lbl_BillDueDate As Label
    Private WithEvents Label42 As Label
    Private WithEvents Label43 As Label
    Private WithEvents Label44 As Label
    Private WithEvents Label45 As Label
    Private WithEvents Label47 As Label
    ''' <summary>
    ''' Button1 is Public, so code outside this assembly can reach it. Narrowing it to Friend or
    ''' Private breaks any such caller. The same applies to the other Public fields below.
    ''' </summary>
    Public WithEvents Button1 As Button
    Private WithEvents Label55 As Label
    Private WithEvents Label56 As Label
    Private WithEvents Label65 As Label
    Private WithEvents Label66 As Label
    Private WithEvents Label67 As Label
    Private WithEvents Label68 As Label
    Public WithEvents DateTimePicker1 As DateTimePicker
    Public WithEvents Button2 As Button
    ''' <summary>
    ''' Radio buttons clear one another only when they share a parent container, so whether these
    ''' pairs act as either-or choices depends on where each is placed.
    ''' </summary>
    Public WithEvents RB_VoucherType As RadioButton
    Public WithEvents RB_VoucherType_Column As RadioButton
    Public WithEvents RB_Date As RadioButton
    Public WithEvents RB_Date_ColumnName As RadioButton
    ''' <summary>
    ''' Value of a DateTimePicker is always a valid DateTime, so this field never reads as empty
    ''' even when the user has picked nothing.
    ''' </summary>
    Public WithEvents DTP_Date_Column_Value As DateTimePicker
    Public WithEvents Chk_ISOptional As CheckBox
    Public WithEvents Chk_Dr_Amt_as_CC_DR As CheckBox
    Public WithEvents Rb_ServiceJV_SingleRow As RadioButton
    Public WithEvents Rb_ServiceJV_General As RadioButton
    Public WithEvents btn_SerJVCr_Add As Button
    Public WithEvents btn_SerJVDr_Add As Button
    Public WithEvents Chk_AdditionalLedgers_Dr As CheckBox
    Public WithEvents Chk_AdditionalLedgers_Cr As CheckBox
    ''' <summary>
    ''' Unlike the other radio buttons here, this one is Private, so a caller that needs its state
    ''' must go through a member of this class.
    ''' </summary>
    Private WithEvents RB_Multiple As RadioButton
    ''' <summary>
    ''' Friend lets any code in the same assembly read or change this check box, but code outside
    ''' the assembly cannot.
    ''' </summary>
    Friend WithEvents Chk_Services_TotalMultipleTransInSigleRow As CheckBox
    Private WithEvents Cbo_Conect2TallyVchType As ComboBox
    Private WithEvents Label22 As Label
    Friend WithEvents Cbo_CC_LedgerName As ComboBox
    Private WithEvents Cbo_LedgerWiseNarration As ComboBox
    Private WithEvents Label77 As Label
    ''' <summary>
    ''' These grid columns are Private, so other classes cannot refer to them by field name.
    ''' </summary>
    Private WithEvents SlNo As DataGridViewTextBoxColumn
    ''' <summary>
    ''' These fields only hold column references, and the grid shows columns by each column's
    ''' DisplayIndex rather than by the order of these declarations.
    ''' </summary>
    Private WithEvents TrDate As DataGridViewTextBoxColumn
    Private WithEvents VchNumber As DataGridViewTextBoxColumn
    Private WithEvents VchType As DataGridViewTextBoxColumn
    Private WithEvents PartyName As DataGridViewTextBoxColumn
    Private WithEvents DebitAmt As DataGridViewTextBoxColumn
    Private WithEvents CreditAmount As DataGridViewTextBoxColumn
    Private WithEvents Narration As DataGridViewTextBoxColumn
    Private WithEvents LedgerWiseNarration As DataGridViewTextBoxColumn
    Private WithEvents TransType As DataGridViewTextBoxColumn
    Private WithEvents PartyLedgerName As DataGridViewTextBoxColumn
    Private WithEvents BuyerName As DataGridViewTextBoxColumn
    Private WithEvents ValueDate As DataGridViewTextBoxColumn
    Private WithEvents InvoiceNo As DataGridViewTextBoxColumn
    Private WithEvents EnteredBy As DataGridViewTextBoxColumn
    Private WithEvents InstNo As DataGridViewTextBoxColumn
    Private WithEvents BillDueDate As DataGridViewTextBoxColumn
    Private WithEvents GSTIN As DataGridViewTextBoxColumn
    Private WithEvents GSTRegType As DataGridViewTextBoxColumn
    Private WithEvents PAN As DataGridViewTextBoxColumn
    Private WithEvents VATTinNo As DataGridViewTextBoxColumn
    Private WithEvents CSTNo As DataGridViewTextBoxColumn
    Private WithEvents Address1 As DataGridViewTextBoxColumn
    Private WithEvents Country As DataGridViewTextBoxColumn
    Private WithEvents StateName As DataGridViewTextBoxColumn
    Private WithEvents PlaceofSupply As DataGridViewTextBoxColumn
    Private WithEvents CostCategory As DataGridViewTextBoxColumn
    Private WithEvents CostCentre As DataGridViewTextBoxColumn
    Private WithEvents CCDebit As DataGridViewTextBoxColumn
    Private WithEvents CCCredit As DataGridViewTextBoxColumn
    Private WithEvents BillType As DataGridViewTextBoxColumn
    Private WithEvents BillRefName As DataGridViewTextBoxColumn
    Private WithEvents BWDebit As DataGridViewTextBoxColumn
    Private WithEvents BWCredit As DataGridViewTextBoxColumn
    Private WithEvents BillCreditPeriod As DataGridViewTextBoxColumn
    Private WithEvents ItemName As DataGridViewTextBoxColumn
    Private WithEvents ItemLedger As DataGridViewTextBoxColumn
    Private WithEvents Rate As DataGridViewTextBoxColumn
    Private WithEvents Quantity As DataGridViewTextBoxColumn
    Private WithEvents UOM As DataGridViewTextBoxColumn
    Private WithEvents Godown As DataGridViewTextBoxColumn
    ''' <summary>
    ''' Rb_CreditNote and Rb_DebitNote are Public like the voucher-type buttons above, so outside
    ''' code can set which note type is chosen.
    ''' </summary>
    Public WithEvents Rb_CreditNote As RadioButton
    Public WithEvents Rb_DebitNote As RadioButton
    Public WithEvents Chk_RoundOff As CheckBox
    ''' <summary>
    ''' Text of a TextBox is a string, so any round-off amount taken from it must be parsed, and
    ''' empty or non-numeric input must be handled before use.
    ''' </summary>
    Public WithEvents Txt_RoundOff As TextBox
    Private WithEvents Label84 As Label


    ''' <summary>
    ''' Dim at class level makes this field Private, and it stays Nothing until assigned.
    ''' </summary>
    Dim dirName As String

    ''' <summary>
    ''' ArrayList stores items as Object, so each column name read back needs a conversion to
    ''' String, and the list is Nothing until created with New.
    ''' </summary>
    Dim CurrentSheet_Column_Names As ArrayList
    ''' <summary>
    ''' An Integer field starts at 0, so before any assignment a stored old value of 0 looks the
    ''' same as a real value of 0.
    ''' </summary>
    Dim CC_OldValue As Integer

End Class
