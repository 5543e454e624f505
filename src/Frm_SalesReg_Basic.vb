' Declares the controls and per-instance working fields of a Windows Forms class, with no methods
' of its own. Two date pickers, a ledger combo box, a checked ledger list with a select-all
' checkbox, and two grids with their text columns are held in WithEvents fields. That lets handler
' methods in other parts of this partial class bind to their events with Handles clauses. Plain
' fields hold dates, names, paths and column counters between those handlers, and one shared field
' holds an Excel interop Application.
Imports System.Management
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.ToolStripStatusLabel
Imports System.IO.File
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net.Http

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_SalesReg_Basic
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Unlike the Friend controls below, these two pickers are Public, so code outside the assembly
    ''' holding a form reference can also read or set them.
    ''' </summary>
    Public WithEvents Dtp_EndDate_Vch As System.Windows.Forms.DateTimePicker
    Public WithEvents Dtp_StartDate_Vch As System.Windows.Forms.DateTimePicker
    Friend WithEvents Chk_SelectAll1 As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_SelectLedger1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents Cbo_LedgerName1 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Fourteen text-column fields, 8 through 21, follow this grid; they are declared separately
    ''' from it.
    ''' </summary>
    Friend WithEvents DGV_DisplayMonthWise As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn21 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' The ten column fields after this grid are numbered 36 to 43, then 53 and 54.
    ''' </summary>
    Friend WithEvents DGV_DisplayExt As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn36 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn37 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn38 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn39 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn40 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn41 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn42 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn43 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn53 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn54 As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' Dim at class level makes these Private instance fields, so every method of one form instance
    ''' sees the same values and they persist between event handler calls.
    ''' </summary>
    Dim Ledger As String
    Dim SelectedLedgerNames As String
    Dim MonthName As String
    Dim MonEndYear As Integer
    Dim Month_StartDate As String
    Dim Month_EndDate As String
    Dim Mon_Year As String

    Private msoffice As String
    Dim LedgersListName As String
    Dim TrendLine_SheetName As String
    Dim filename As String
    Dim FinalFile_Path As String

    Dim StartDate1 As String
    Dim EndDate1 As String
    Dim GroupByFld As String
    ''' <summary>
    ''' Typed As Object, so any value can be stored here and member access on it is late bound.
    ''' </summary>
    Dim CntValue As Object

    Dim column As Integer
    Dim MinusCol As Integer
    Dim OtherCol As Integer


    ''' <summary>
    ''' In VB.NET both names take the String type; the trailing As applies to the whole list.
    ''' </summary>
    Dim debitCol, creditCol As String
    Dim totalCol As Integer

    ''' <summary>
    ''' Long is 64-bit, unlike the Integer counters beside it.
    ''' </summary>
    Dim row As Long

    ''' <summary>
    ''' Both d_n and c_n are Integer.
    ''' </summary>
    Dim d_n, c_n As Integer
    Dim FldName As String

    ''' <summary>
    ''' Shared, so every instance of this form uses one Excel Application reference, and Public, so
    ''' code outside the form can use it too.
    ''' </summary>
    Public Shared xlApp As Microsoft.Office.Interop.Excel.Application


End Class
