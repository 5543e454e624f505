' Declares part of a Windows Forms form class: grid column fields, all text-box columns except one
' combo-box column, plus form-level fields that hold paths, a working string, row indices and a
' row reference. Members in the class's other partial declarations can share these fields.
' Declaring the columns WithEvents lets handlers elsewhere in the class bind to their events with
' Handles clauses.
Imports System.Runtime.InteropServices
Imports System.Drawing.Text
Imports System.Security.Permissions
Imports System.ComponentModel
Imports Newtonsoft.Json
Imports System.Xml.Serialization
Imports System.Management

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_PreviewSales
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend access lets other code in the same assembly reach each column directly.
    ''' </summary>
    Friend WithEvents ReferenceNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ValueDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ChequeNo As System.Windows.Forms.DataGridViewTextBoxColumn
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
    ''' <summary>
    ''' This is the only combo-box column here, so its cells take a value from a list rather than
    ''' free text.
    ''' </summary>
    Friend WithEvents GSTRegisterationType As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents BuyerName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents EnteredBy As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Godown As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MailingName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PartyAddress1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PartyAddress2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PartyAddress3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LedStateName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CountryName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PartyGSTIN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Place_Of_Supply As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' These are Public, so code outside the form can set or read them on the instance.
    ''' </summary>
    Public BankName As String
    Public savePAth As String
    ''' <summary>
    ''' Like the other String fields here, this stays Nothing until assigned.
    ''' </summary>
    Dim newFileName As String

    Dim str As String
    Dim rindex As Integer
    ''' <summary>
    ''' This stays Nothing until a row is assigned to it.
    ''' </summary>
    Dim NewRow As DataGridViewRow
    ''' <summary>
    ''' Both indices default to 0, which is also the index of the first grid row.
    ''' </summary>
    Private CopyRowIndex As Integer
    Private PasteRowIndex As Integer
    Private sheetnameSaved As String

    Dim xmlpath As String

End Class
