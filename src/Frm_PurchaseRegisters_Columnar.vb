' Declares, as a designer-generated partial class, the controls of a Windows Forms form: numbered
' text-box grid columns, a selection group of three radio buttons with a text box and a Show
' button, option check boxes and a second DataGridView, together with private string fields for
' dates, a response text, a ledger and sheet names.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_PurchaseRegisters_Columnar
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets any method in this class attach to these controls' events with a Handles
    ''' clause; the numbers in the column names are not contiguous and do not set their display
    ''' order.
    ''' </summary>
    Friend WithEvents DataGridViewTextBoxColumn36 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn37 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn35 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn34 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn33 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn31 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn32 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Grp_SelectBy As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_Group As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Ledger As System.Windows.Forms.RadioButton
    Friend WithEvents Txt_Contains As System.Windows.Forms.TextBox
    Friend WithEvents Btn_Show As System.Windows.Forms.Button
    Friend WithEvents Rb_Contains As System.Windows.Forms.RadioButton
    Friend WithEvents Chk_Columnar4NotSelectedLedgers As System.Windows.Forms.CheckBox
    Friend WithEvents DGV_DisplayExt As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn40 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn41 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn42 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn43 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn50 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn51 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_Columnar4SelLedgers As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_GroupByLedgerNames As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Dim at class level makes private instance fields; this one Dim declares both names as
    ''' String, each starting as Nothing.
    ''' </summary>
    Dim CreatedShtName, CreatedShtName1 As String

    ''' <summary>
    ''' The start and end dates are kept as text, not Date values, so any date arithmetic needs
    ''' parsing first.
    ''' </summary>
    Dim StartDate1 As String
    Dim EndDate1 As String
    Dim responseFromTallyServer As String
    Dim Ledger As String
    ''' <summary>
    ''' Each of these string fields holds Nothing until it is assigned.
    ''' </summary>
    Dim SheetFileName As String
    Dim ASheetName As String
    Dim PSheetName As String
    Dim ResultShtName As String

End Class
