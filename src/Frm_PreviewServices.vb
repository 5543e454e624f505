' A Windows Forms window class that declares a set of text-box grid columns, public fields other
' code can set, and private working state. Its constructor builds the form, and its Dispose
' override releases the form's component container.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Frm_PreviewServices
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declared WithEvents so that event handlers can bind to these column objects with Handles
    ''' clauses.
    ''' </summary>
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
    Friend WithEvents GSTRegisterationType As DataGridViewTextBoxColumn
    Friend WithEvents BuyerName As DataGridViewTextBoxColumn
    Friend WithEvents EnteredBy As DataGridViewTextBoxColumn
    Friend WithEvents LedgerWiseNarration As DataGridViewTextBoxColumn

    ''' <summary>
    ''' Public fields can be set from outside the form. They start as Nothing, False or an empty
    ''' DataTable.
    ''' </summary>
    Public RctPymt_ShtName As String = Nothing
    Public TypeOfData As String = Nothing
    Public dtpreviewdata As New DataTable
    Public Loadtallydata As Boolean = False
    Public BankName As String = Nothing
    Public savePAth As String = Nothing
    ''' <summary>
    ''' Private working state starts at False, zero or Nothing on each new instance.
    ''' </summary>
    Dim editModeOn As Boolean = False
    Dim MandatoryInvalidCnt As Integer = 0
    Dim DebitCreditValid As Integer = 0

    Dim newFileName As String = Nothing
    Dim SelCompanies As New List(Of String)
    Dim str As String = Nothing
    Dim rindex As Integer
    Dim NewRow As DataGridViewRow
    Dim CopyRowIndex As Integer
    Dim PasteRowIndex As Integer
    Dim sheetnameSaved As String = Nothing
    Public ListofLedgers As New List(Of String)
    Private xmlpath As String = Nothing
    Dim Noreloadledgers As Boolean = False
    Dim ListofVoucherTypes As New List(Of String)
    Public CCAvailable As Boolean = False
    Public BWAvailable As Boolean = False
    Public InventoriesAvailable As Boolean = False
    Private listOfledgerstoTest As New List(Of String)

    ''' <summary>
    ''' Calls InitializeComponent, so the form's controls exist once New returns.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even if releasing the container throws.
        Try
            ' Components are released only on an explicit Dispose, not from a finalizer, and only
            ' if a container was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
