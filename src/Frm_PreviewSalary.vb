' Partial Windows Forms class that declares the salary preview form's grid columns and the fields
' holding its data and state, built by the designer's InitializeComponent and torn down by
' Dispose. Public fields can be assigned from outside the form, while the rest stay private.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_PreviewSalary
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Grid columns are declared WithEvents so handlers can attach to them through Handles clauses.
    ''' </summary>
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
    ''' String fields start as Nothing rather than an empty string.
    ''' </summary>
    Public TypeOfData As String = Nothing
    Public dtpreviewdata As New DataTable
    Public Loadtallydata As Boolean = False
    Public BankName As String = Nothing
    Public savePAth As String = Nothing
    ''' <summary>
    ''' Private editing and validation state; both counters start at zero.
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
    Dim xmlpath As String = Nothing
    Dim Noreloadledgers As Boolean = False
    Public CCAvailable As Boolean = False
    Public BWAvailable As Boolean = False
    Public InventoriesAvailable As Boolean = False
    Dim listOfledgerstoTest As New List(Of String)
    Public salariesOrJvs As String = Nothing

    ''' <summary>
    ''' InitializeComponent runs first so the designer-built controls exist before anything uses
    ''' them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally ensures the base Dispose still runs if disposing the components throws.
        Try
            ' Components are released only on explicit disposal, and the Nothing check covers a
            ' form that created no container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
