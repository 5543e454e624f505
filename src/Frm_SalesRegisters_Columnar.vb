' Declares the controls of a designer-generated Windows Forms class: grid columns, selection radio
' buttons, a filter text box, a show button, a second grid, columnar option check boxes and a rich
' text box, plus form-level strings for dates, a response, a ledger and sheet and file names. The
' WithEvents fields let handlers attach to these controls through Handles clauses. The plain Dim
' fields are private to the class and keep their values for the life of each form instance, so any
' method of that instance can read what another one stored.
Imports System.ComponentModel
Imports iTextSharp.text.pdf.qrcode
Imports iTextSharp.text.pdf

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_SalesRegisters_Columnar
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The numbered column names and the descriptive ones such as Bill_Type are both plain fields,
    ''' so renaming one means updating every place in the class that refers to it.
    ''' </summary>
    Friend WithEvents DataGridViewTextBoxColumn46 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn47 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn48 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn49 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Bill_Type As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Ref_Name As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BW_Debit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BW_Credit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Credit_Period As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RTxt_XML1 As System.Windows.Forms.RichTextBox
    Friend WithEvents Grp_SelectBy As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_Group As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Ledger As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Contains As System.Windows.Forms.RadioButton
    Friend WithEvents Txt_Contains As System.Windows.Forms.TextBox
    Friend WithEvents Btn_Show As System.Windows.Forms.Button
    Friend WithEvents DGV_DisplayExt As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn40 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn41 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn42 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn43 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn50 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn51 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Chk_Columnar4NotSelectedLedgers As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_GroupByLedgerNames As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Columnar4SelLedgers As System.Windows.Forms.CheckBox

    '06.01.2022
    ''' <summary>
    ''' Excel worksheet names are limited to 31 characters and cannot contain certain characters
    ''' such as slash, colon or brackets. Any name kept here or in the sheet-name fields below must
    ''' fit those rules.
    ''' </summary>
    Dim CreatedShtName As String
    Dim CreatedShtName1 As String

    ''' <summary>
    ''' The start and end dates are kept as String rather than Date, so code that compares them or
    ''' does date arithmetic with them must parse them first.
    ''' </summary>
    Dim StartDate1 As String
    Dim EndDate1 As String
    ''' <summary>
    ''' The response is held as raw text and stays in this field until it is overwritten.
    ''' </summary>
    Dim responseFromTallyServer As String
    Dim Ledger As String
    ''' <summary>
    ''' Like the other String fields here, this starts as Nothing rather than an empty string until
    ''' a value is assigned.
    ''' </summary>
    Dim SheetFileName As String
    Dim ASheetName As String
    Dim PSheetName As String
    Dim ResultShtName As String

End Class
