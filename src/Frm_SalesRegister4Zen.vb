' Builds a fixed-size sales register dialog with controls nested three levels deep. The form holds
' Grp_Vouchers and four buttons. Grp_Vouchers holds the two period radio buttons, the period group
' with its date pickers, and GroupBox3, and GroupBox3 holds two grids. The constructor runs
' InitializeComponent, which creates every control, fills the voucher grid with 39 text columns
' and the detail grid with 10, then resumes layout from the inner groups outward. The period group
' and GroupBox3 both start hidden, with the all-dates option checked. Private fields keep sheet
' names, running tax totals and period strings alongside the controls.
Imports System.Net.NetworkInformation
Imports System.Reflection.Emit

Imports Microsoft.Win32
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_SalesRegister4Zen
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the component container
        ' throws.
        Try
            ' The container is touched only when disposing is True, since during finalization
            ' other managed objects may already be collected; it stays Nothing when no designer
            ' components need it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Base Control disposal also disposes every child in the Controls collections, which
            ' is how the buttons, groups and grids are released, since none of them is added to
            ' components.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents fields let handlers bind through Handles clauses; assigning a new object to one
    ''' of these fields moves those handlers to the new object.
    ''' </summary>
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Column13 through Column39 join Column1 to Column12 in DGV_Display_Vch, and their grid index
    ''' follows the AddRange order, not this declaration order.
    ''' </summary>
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column22 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column23 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column24 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column25 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column26 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column27 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Column14 is declared out of sequence but sits at index 13 in the voucher grid, between
    ''' Column13 and Column15, with header IGST Rate; Column15, IGST Amount, is index 14.
    ''' </summary>
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column28 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column30 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column31 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column32 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column33 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column34 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column35 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column36 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column37 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column38 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column39 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' The buttons sit directly on the form: OK below the voucher group at y 402, and Cancel, Help
    ''' and Quick Tip stacked at x 800, at y 10, 44 and 78.
    ''' </summary>
    Friend WithEvents Btn_OK As System.Windows.Forms.Button
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Btn_QuickTip As System.Windows.Forms.Button
    ''' <summary>
    ''' Column29 is placed at index 28 in the voucher grid, though its field is declared after the
    ''' buttons.
    ''' </summary>
    Friend WithEvents Column29 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Grp_Vouchers As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' GroupBox3 starts with Visible False, so neither grid inside it shows until code sets it
    ''' visible.
    ''' </summary>
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' AllowUserToAddRows is False, so Rows.Count counts only rows added by code, with no trailing
    ''' blank new row; this grid sits at y 186, below the voucher grid.
    ''' </summary>
    Friend WithEvents DGV_Display As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Despite its number, this column is index 0 (Date) in DGV_Display; 103 is index 1, 104 is
    ''' index 2, and 11 through 19 fill indexes 3 to 9, ending with Amount at 9.
    ''' </summary>
    Friend WithEvents DataGridViewTextBoxColumn99 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn103 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn104 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn19 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' The two voucher radio buttons choose between the accounting system's period and a custom
    ''' range taken from the start and end date pickers.
    ''' </summary>
    Friend WithEvents Rb_TallyGateway_Vch As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' This group starts hidden while Rb_TallyGateway_Vch is Checked, so the date pickers are not
    ''' visible at first.
    ''' </summary>
    Friend WithEvents Grp_CustomVch As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    ''' <summary>
    ''' No format, minimum or maximum is set on either picker, so each uses the DateTimePicker
    ''' defaults, including today's date as its starting value.
    ''' </summary>
    Friend WithEvents Dtp_EndDate_Vch As System.Windows.Forms.DateTimePicker
    Friend WithEvents Dtp_StartDate_Vch As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label6 As System.Windows.Forms.Label
    ''' <summary>
    ''' Both radio buttons share Grp_Vouchers as parent, so checking one clears the other
    ''' automatically.
    ''' </summary>
    Friend WithEvents Rb_Custom_Vch As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' This grid has 39 columns, indexed by their AddRange position; for example, Column11 (Taxable
    ''' Value) is index 10 and Column33 (Voucher Date) is index 32.
    ''' </summary>
    Friend WithEvents DGV_Display_Vch As System.Windows.Forms.DataGridView
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Btn_Help As System.Windows.Forms.Button

    ''' <summary>
    ''' Dim at class level declares Private fields, so nothing outside this class can read these
    ''' names.
    ''' </summary>
    Dim SalesRegisterShtName As String = Nothing
    Dim SalesRegisterColShtName As String = Nothing


    ''' <summary>
    ''' These running totals are instance fields, so they keep their values for as long as this form
    ''' instance lives unless reset before each run.
    ''' </summary>
    Dim InvoiceTotalAmount As Double = 0
    ''' <summary>
    ''' Each Double total starts at 0 when the form is created, holding fractional amounts rather
    ''' than whole numbers.
    ''' </summary>
    Dim TaxableAmountWithMultiple As Double = 0
    Dim IGSTAmountWithMultiple As Double = 0
    Dim CGSTAmountWithMultiple As Double = 0
    Dim SGSTAmountWithMultiple As Double = 0
    Dim CessAmountWithMultiple As Double = 0

    Dim Ledger As String = Nothing
    Dim SelectedLedgerNames As String = Nothing
    Dim MonthName As String = Nothing
    ''' <summary>
    ''' An Integer field starts at zero, so it holds no real year until code assigns one.
    ''' </summary>
    Dim MonEndYear As Integer
    ''' <summary>
    ''' Period bounds are stored as strings rather than DateTime, so comparing or adding to them
    ''' needs a parse first.
    ''' </summary>
    Dim Month_StartDate As String = Nothing
    Dim Month_EndDate As String = Nothing
    Dim Mon_Year As String = Nothing
    ''' <summary>
    ''' The list and the autocomplete collection are created with the form, so they start empty
    ''' rather than Nothing.
    ''' </summary>
    Dim lst As List(Of String) = New List(Of String)()
    ''' <summary>
    ''' MySource is created once per form, so entries added to it stay across runs unless cleared.
    ''' </summary>
    Dim MySource As New AutoCompleteStringCollection()
    Dim msoffice As String = Nothing
    ''' <summary>
    ''' The row counter starts at zero for each new form instance.
    ''' </summary>
    Dim RCnt As Integer = 0
    Dim LedgersListName As String = Nothing
    Dim TrendLine_SheetName As String = Nothing
    ''' <summary>
    ''' These start as Nothing; joining one with &amp; treats it as an empty string, while calling a
    ''' method on it throws NullReferenceException.
    ''' </summary>
    Dim filename As String = Nothing
    Dim FinalFile_Path As String = Nothing
    Dim StartDate1 As String = Nothing
    Dim EndDate1 As String = Nothing
    Dim Result As String = Nothing

    ''' <summary>
    ''' InitializeComponent creates every control, so any constructor code that touches a control
    ''' must come after this call or it will find Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub


    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column22 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column23 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column24 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column25 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column26 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column27 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column28 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column30 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column31 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column32 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column33 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column34 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column35 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column36 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column37 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column38 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column39 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.Column29 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Grp_Vouchers = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.DGV_Display = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn99 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn103 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn104 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Rb_TallyGateway_Vch = New System.Windows.Forms.RadioButton()
        Me.Grp_CustomVch = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Dtp_EndDate_Vch = New System.Windows.Forms.DateTimePicker()
        Me.Dtp_StartDate_Vch = New System.Windows.Forms.DateTimePicker()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Rb_Custom_Vch = New System.Windows.Forms.RadioButton()
        Me.DGV_Display_Vch = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Grp_Vouchers.SuspendLayout()
        Me.Grp_CustomVch.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Column1
        '
        Me.Column1.HeaderText = "Voucher Type"
        Me.Column1.Name = "Column1"
        '
        'Column2
        '
        Me.Column2.HeaderText = ""
        Me.Column2.Name = "Column2"
        '
        'Column3
        '
        Me.Column3.HeaderText = "GSTIN"
        Me.Column3.Name = "Column3"
        '
        'Column4
        '
        Me.Column4.HeaderText = "Invoice No"
        Me.Column4.Name = "Column4"
        '
        'Column5
        '
        Me.Column5.HeaderText = "Invoice Date"
        Me.Column5.Name = "Column5"
        '
        'Column6
        '
        Me.Column6.HeaderText = ""
        Me.Column6.Name = "Column6"
        '
        'Column7
        '
        Me.Column7.HeaderText = ""
        Me.Column7.Name = "Column7"
        '
        'Column8
        '
        Me.Column8.HeaderText = ""
        Me.Column8.Name = "Column8"
        '
        'Column9
        '
        Me.Column9.HeaderText = ""
        Me.Column9.Name = "Column9"
        '
        'Column10
        '
        Me.Column10.HeaderText = ""
        Me.Column10.Name = "Column10"
        '
        'Column11
        '
        Me.Column11.HeaderText = "Taxable Value"
        Me.Column11.Name = "Column11"
        '
        'Column12
        '
        Me.Column12.HeaderText = "Invoice Value"
        Me.Column12.Name = "Column12"
        '
        'Column13
        '
        Me.Column13.HeaderText = ""
        Me.Column13.Name = "Column13"
        '
        'Column14
        '
        Me.Column14.HeaderText = "IGST Rate"
        Me.Column14.Name = "Column14"
        '
        'Column15
        '
        Me.Column15.HeaderText = "IGST Amount"
        Me.Column15.Name = "Column15"
        '
        'Column16
        '
        Me.Column16.HeaderText = "CGST Rate"
        Me.Column16.Name = "Column16"
        '
        'Column17
        '
        Me.Column17.HeaderText = "CGST Amount"
        Me.Column17.Name = "Column17"
        '
        'Column18
        '
        Me.Column18.HeaderText = "SGST Rate"
        Me.Column18.Name = "Column18"
        '
        'Column19
        '
        Me.Column19.HeaderText = "SGST Amount"
        Me.Column19.Name = "Column19"
        '
        'Column20
        '
        Me.Column20.HeaderText = "Cess Rate"
        Me.Column20.Name = "Column20"
        '
        'Column21
        '
        Me.Column21.HeaderText = "Cess Amount"
        Me.Column21.Name = "Column21"
        '
        'Column22
        '
        Me.Column22.HeaderText = "State Code"
        Me.Column22.Name = "Column22"
        '
        'Column23
        '
        Me.Column23.HeaderText = ""
        Me.Column23.Name = "Column23"
        '
        'Column24
        '
        Me.Column24.HeaderText = ""
        Me.Column24.Name = "Column24"
        '
        'Column25
        '
        Me.Column25.HeaderText = ""
        Me.Column25.Name = "Column25"
        '
        'Column26
        '
        Me.Column26.HeaderText = ""
        Me.Column26.Name = "Column26"
        '
        'Column27
        '
        Me.Column27.HeaderText = ""
        Me.Column27.Name = "Column27"
        '
        'Column28
        '
        Me.Column28.HeaderText = ""
        Me.Column28.Name = "Column28"
        '
        'Column29
        '
        Me.Column29.HeaderText = ""
        Me.Column29.Name = "Column29"
        '
        'Column30
        '
        Me.Column30.HeaderText = ""
        Me.Column30.Name = "Column30"
        '
        'Column31
        '
        Me.Column31.HeaderText = ""
        Me.Column31.Name = "Column31"
        '
        'Column32
        '
        Me.Column32.HeaderText = "Voucher No"
        Me.Column32.Name = "Column32"
        '
        'Column33
        '
        Me.Column33.HeaderText = "Voucher Date"
        Me.Column33.Name = "Column33"
        '
        'Column34
        '
        Me.Column34.HeaderText = ""
        Me.Column34.Name = "Column34"
        '
        'Column35
        '
        Me.Column35.HeaderText = ""
        Me.Column35.Name = "Column35"
        '
        'Column36
        '
        Me.Column36.HeaderText = ""
        Me.Column36.Name = "Column36"
        '
        'Column37
        '
        Me.Column37.HeaderText = ""
        Me.Column37.Name = "Column37"
        '
        'Column38
        '
        Me.Column38.HeaderText = ""
        Me.Column38.Name = "Column38"
        '
        'Column39
        '
        Me.Column39.HeaderText = ""
        Me.Column39.Name = "Column39"
        '
        'DataGridViewTextBoxColumn99
        '
        Me.DataGridViewTextBoxColumn99.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn99.Name = "DataGridViewTextBoxColumn99"
        '
        'DataGridViewTextBoxColumn103
        '
        Me.DataGridViewTextBoxColumn103.HeaderText = "Voucher Type"
        Me.DataGridViewTextBoxColumn103.Name = "DataGridViewTextBoxColumn103"
        '
        'DataGridViewTextBoxColumn104
        '
        Me.DataGridViewTextBoxColumn104.HeaderText = "Voucher No"
        Me.DataGridViewTextBoxColumn104.Name = "DataGridViewTextBoxColumn104"
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "Shipping Bill No"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "Shipping Bill Date"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.HeaderText = "Port Code"
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.HeaderText = "Quantity"
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        '
        'DataGridViewTextBoxColumn17
        '
        Me.DataGridViewTextBoxColumn17.HeaderText = "Alt Units"
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        '
        'DataGridViewTextBoxColumn18
        '
        Me.DataGridViewTextBoxColumn18.HeaderText = "Rate"
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        '
        'DataGridViewTextBoxColumn19
        '
        Me.DataGridViewTextBoxColumn19.HeaderText = "Amount"
        Me.DataGridViewTextBoxColumn19.Name = "DataGridViewTextBoxColumn19"
        '
        'Grp_Vouchers
        '
        Me.Grp_Vouchers.Location = New System.Drawing.Point(10, 10)
        Me.Grp_Vouchers.Name = "Grp_Vouchers"
        Me.Grp_Vouchers.Text = "Sales Vouchers"
        Me.Grp_Vouchers.Size = New System.Drawing.Size(780, 386)
        Me.Controls.Add(Me.Grp_Vouchers)
        '
        'Btn_OK
        '
        Me.Btn_OK.Location = New System.Drawing.Point(10, 402)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Text = "OK"
        Me.Btn_OK.Size = New System.Drawing.Size(90, 28)
        Me.Controls.Add(Me.Btn_OK)
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(800, 10)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(90, 28)
        Me.Controls.Add(Me.Btn_Cancel)
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(800, 44)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.Size = New System.Drawing.Size(90, 28)
        Me.Controls.Add(Me.Btn_Help)
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.Location = New System.Drawing.Point(800, 78)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Text = "Quick Tip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(90, 28)
        Me.Controls.Add(Me.Btn_QuickTip)
        '
        'Rb_TallyGateway_Vch
        '
        Me.Rb_TallyGateway_Vch.Location = New System.Drawing.Point(10, 20)
        Me.Rb_TallyGateway_Vch.Name = "Rb_TallyGateway_Vch"
        Me.Rb_TallyGateway_Vch.AutoSize = True
        Me.Rb_TallyGateway_Vch.Text = "All dates"
        Me.Rb_TallyGateway_Vch.Size = New System.Drawing.Size(150, 21)
        Me.Rb_TallyGateway_Vch.Checked = True
        Me.Grp_Vouchers.Controls.Add(Me.Rb_TallyGateway_Vch)
        '
        'Rb_Custom_Vch
        '
        Me.Rb_Custom_Vch.Location = New System.Drawing.Point(10, 47)
        Me.Rb_Custom_Vch.Name = "Rb_Custom_Vch"
        Me.Rb_Custom_Vch.AutoSize = True
        Me.Rb_Custom_Vch.Text = "Custom period"
        Me.Rb_Custom_Vch.Size = New System.Drawing.Size(150, 21)
        Me.Grp_Vouchers.Controls.Add(Me.Rb_Custom_Vch)
        '
        'Grp_CustomVch
        '
        Me.Grp_CustomVch.Location = New System.Drawing.Point(10, 74)
        Me.Grp_CustomVch.Name = "Grp_CustomVch"
        Me.Grp_CustomVch.Text = "Period"
        Me.Grp_CustomVch.Size = New System.Drawing.Size(170, 126)
        Me.Grp_CustomVch.Visible = False
        Me.Grp_Vouchers.Controls.Add(Me.Grp_CustomVch)
        '
        'GroupBox3
        '
        Me.GroupBox3.Location = New System.Drawing.Point(190, 20)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Text = ""
        Me.GroupBox3.Size = New System.Drawing.Size(580, 356)
        Me.GroupBox3.Visible = False
        Me.Grp_Vouchers.Controls.Add(Me.GroupBox3)
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(10, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.AutoSize = True
        Me.Label6.Text = "From"
        Me.Label6.Size = New System.Drawing.Size(120, 17)
        Me.Grp_CustomVch.Controls.Add(Me.Label6)
        '
        'Dtp_StartDate_Vch
        '
        Me.Dtp_StartDate_Vch.Location = New System.Drawing.Point(10, 43)
        Me.Dtp_StartDate_Vch.Name = "Dtp_StartDate_Vch"
        Me.Dtp_StartDate_Vch.Size = New System.Drawing.Size(150, 22)
        Me.Grp_CustomVch.Controls.Add(Me.Dtp_StartDate_Vch)
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(10, 71)
        Me.Label2.Name = "Label2"
        Me.Label2.AutoSize = True
        Me.Label2.Text = "To"
        Me.Label2.Size = New System.Drawing.Size(120, 17)
        Me.Grp_CustomVch.Controls.Add(Me.Label2)
        '
        'Dtp_EndDate_Vch
        '
        Me.Dtp_EndDate_Vch.Location = New System.Drawing.Point(10, 94)
        Me.Dtp_EndDate_Vch.Name = "Dtp_EndDate_Vch"
        Me.Dtp_EndDate_Vch.Size = New System.Drawing.Size(150, 22)
        Me.Grp_CustomVch.Controls.Add(Me.Dtp_EndDate_Vch)
        '
        'DGV_Display_Vch
        '
        Me.DGV_Display_Vch.Location = New System.Drawing.Point(10, 20)
        Me.DGV_Display_Vch.Name = "DGV_Display_Vch"
        Me.DGV_Display_Vch.Size = New System.Drawing.Size(560, 160)
        Me.DGV_Display_Vch.AllowUserToAddRows = False
        Me.DGV_Display_Vch.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display_Vch.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.Column7, Me.Column8, Me.Column9, Me.Column10, Me.Column11, Me.Column12, Me.Column13, Me.Column14, Me.Column15, Me.Column16, Me.Column17, Me.Column18, Me.Column19, Me.Column20, Me.Column21, Me.Column22, Me.Column23, Me.Column24, Me.Column25, Me.Column26, Me.Column27, Me.Column28, Me.Column29, Me.Column30, Me.Column31, Me.Column32, Me.Column33, Me.Column34, Me.Column35, Me.Column36, Me.Column37, Me.Column38, Me.Column39})
        Me.GroupBox3.Controls.Add(Me.DGV_Display_Vch)
        '
        'DGV_Display
        '
        Me.DGV_Display.Location = New System.Drawing.Point(10, 186)
        Me.DGV_Display.Name = "DGV_Display"
        Me.DGV_Display.Size = New System.Drawing.Size(560, 160)
        Me.DGV_Display.AllowUserToAddRows = False
        Me.DGV_Display.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Display.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn99, Me.DataGridViewTextBoxColumn103, Me.DataGridViewTextBoxColumn104, Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn12, Me.DataGridViewTextBoxColumn13, Me.DataGridViewTextBoxColumn16, Me.DataGridViewTextBoxColumn17, Me.DataGridViewTextBoxColumn18, Me.DataGridViewTextBoxColumn19})
        Me.GroupBox3.Controls.Add(Me.DGV_Display)
        '
        'Frm_SalesRegister4Zen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(900, 440)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_SalesRegister4Zen"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sales Register"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.Grp_CustomVch.ResumeLayout(False)
        Me.Grp_CustomVch.PerformLayout()
        Me.Grp_Vouchers.ResumeLayout(False)
        Me.Grp_Vouchers.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
