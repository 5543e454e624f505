' Holds the designer-side half of the bank statement preview form: fifteen grid text columns
' declared WithEvents, plus form-level state fields with their starting values. The constructor
' runs InitializeComponent, and Dispose releases the designer's component container before handing
' off to the base Form.
Imports System.ComponentModel
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms.ComboBox
Imports Microsoft.VisualBasic.ApplicationServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_BankStatementPreview
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declared WithEvents so handlers can attach to these columns through Handles clauses, and
    ''' Friend so other code in the same assembly can reach them.
    ''' </summary>
    Friend WithEvents PartyLedgerName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Address As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StateName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Country As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GSTIN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PAN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PlaceofSupply As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CSTNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VATTinNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SupplierDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SupplierInvoice As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents IsAdvanceReceipt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GSTRegisterationType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BuyerName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents EnteredBy As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' Public and created with the form, so callers can fill or read this table before or after the
    ''' form is shown without it being Nothing.
    ''' </summary>
    Public dtpreviewdata As New System.Data.DataTable
    Public Loadtallydata As Boolean = False
    Public BankName As String = Nothing
    Public savePAth As String = Nothing
    Public AutoNum As Boolean = False
    Dim editModeOn As Boolean = False
    ''' <summary>
    ''' This counter starts at 1, while DebitCreditValid below starts at 0; keep both defaults in
    ''' mind when changing how they are compared.
    ''' </summary>
    Dim MandatoryInvalidCnt As Integer = 1
    Dim newFileName As String = Nothing
    Dim SelCompanies As New List(Of String)
    Dim str As String = Nothing
    Dim rindex As Integer
    Dim NewRow As System.Windows.Forms.DataGridViewRow
    Dim CopyRowIndex As Integer
    Dim PasteRowIndex As Integer
    Dim sheetnameSaved As String = Nothing
    Dim ListofLedgers As New List(Of String)
    Dim ListofVoucherTypes As New List(Of String)
    Dim Xmlpath As String = Nothing
    Dim DebitCreditValid As Integer = 0
    Public CCAvailable As Boolean = False
    Public BWAvailable As Boolean = False
    Public InventoriesAvailable As Boolean = False
    Private Noreloadledgers As Boolean = False
    Private NoreloadVoucherTypes As Boolean = False
    Dim listOfledgerstoTest As New List(Of String)
    Dim PaymentVchNo As String = Nothing
    Dim ReceiptVchNo As String = Nothing
    Dim ContraVchNo As String = Nothing

    ''' <summary>
    ''' InitializeComponent must run first so the designer-built controls exist before any later
    ''' constructor code touches them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Managed components are released only on an explicit Dispose call; when disposing is
            ' False or the container was never created, this step is skipped.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Sits in Finally so the base Form still releases its resources even if disposing the
            ' components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
