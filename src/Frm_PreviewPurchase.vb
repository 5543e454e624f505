' Declares a purchase-preview Windows Forms window whose grid columns are fields, alongside shared
' state such as a preview DataTable, ledger and voucher-type lists and availability flags. The
' constructor builds the designer controls, and Dispose releases the designer's component
' container before the base form cleans up.
Imports System.ComponentModel
Imports System.Net.Http
Imports Newtonsoft.Json

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_PreviewPurchase
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring the columns WithEvents lets handlers attach to them through Handles clauses.
    ''' </summary>
    Friend WithEvents ChequeNo As DataGridViewTextBoxColumn
    Friend WithEvents PartyLedgerName As DataGridViewTextBoxColumn
    Friend WithEvents Address As DataGridViewTextBoxColumn
    Friend WithEvents StateName As DataGridViewTextBoxColumn
    Friend WithEvents Country As DataGridViewTextBoxColumn
    Friend WithEvents GSTIN As DataGridViewTextBoxColumn
    Friend WithEvents PAN As DataGridViewTextBoxColumn
    Friend WithEvents PlaceofSupply As DataGridViewTextBoxColumn
    Friend WithEvents CSTNo As DataGridViewTextBoxColumn
    Friend WithEvents VATTinNo As DataGridViewTextBoxColumn
    Friend WithEvents SupplierDate As DataGridViewTextBoxColumn
    Friend WithEvents SupplierInvoice As DataGridViewTextBoxColumn
    Friend WithEvents IsAdvanceReceipt As DataGridViewTextBoxColumn
    ''' <summary>
    ''' This is the only combo box column in the list, so its cells take a value from a drop-down
    ''' list rather than free text.
    ''' </summary>
    Friend WithEvents GSTRegisterationType As DataGridViewComboBoxColumn
    Friend WithEvents BuyerName As DataGridViewTextBoxColumn
    Friend WithEvents EnteredBy As DataGridViewTextBoxColumn
    Friend WithEvents MailingName As DataGridViewTextBoxColumn
    Friend WithEvents PartyAddress1 As DataGridViewTextBoxColumn
    Friend WithEvents PartyAddress2 As DataGridViewTextBoxColumn
    Friend WithEvents PartyAddress3 As DataGridViewTextBoxColumn
    Friend WithEvents LedStateName As DataGridViewTextBoxColumn
    Friend WithEvents CountryName As DataGridViewTextBoxColumn
    Friend WithEvents PartyGSTIN As DataGridViewTextBoxColumn
    Friend WithEvents Place_Of_Supply As DataGridViewTextBoxColumn

    Dim DebitCreditValid As Integer = 0
    ''' <summary>
    ''' Created when the form is constructed, so this table is empty rather than Nothing until
    ''' something fills it.
    ''' </summary>
    Public dtpreviewdata As New DataTable
    Public Loadtallydata As Boolean = False
    Public BankName As String = Nothing
    Public savePAth As String = Nothing
    Dim editModeOn As Boolean = False
    ''' <summary>
    ''' Starts at 1 rather than 0.
    ''' </summary>
    Dim MandatoryInvalidCnt As Integer = 1
    Dim newFileName As String = Nothing
    ''' <summary>
    ''' These lists start empty, so items can be added without checking for Nothing first.
    ''' </summary>
    Dim SelCompanies As New List(Of String)()
    Dim str As String = Nothing

    Dim rindex As Integer

    Private NewRow As DataGridViewRow
    Private CopyRowIndex As Integer
    Private PasteRowIndex As Integer

    Dim sheetnameSaved As String = Nothing
    Public ListofLedgers As New List(Of String)
    Dim xmlpath As String = Nothing
    Dim Noreloadledgers As Boolean = False
    Dim NoreloadVoucherTypes As Boolean = False
    Dim ListofVoucherTypes As New List(Of String)

    Public CCAvailable As Boolean = False
    Public BWAvailable As Boolean = False
    Public InventoriesAvailable As Boolean = False
    Dim listOfledgerstoTest As New List(Of String)

    ''' <summary>
    ''' InitializeComponent creates the designer controls and must run before any of them are used.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form's Dispose run even if disposing the container
        ' throws.
        Try
            ' The container is released only on an explicit Dispose, and only if the designer
            ' created one.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
