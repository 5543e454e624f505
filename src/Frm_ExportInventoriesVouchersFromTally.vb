' Defines a Windows Forms form class and the state its methods share: date-range strings, sheet
' and ledger names, row counters, ArrayLists, and several List(Of String) and
' AutoCompleteStringCollection pairs, all created when an instance is made. The constructor builds
' the form's controls through InitializeComponent. Dispose releases the components container first
' and then hands off to the base form's disposal.
Imports Microsoft.Win32
Imports WINCER_GRD
Imports Microsoft.Office.Interop
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Management
Imports System.Math
Imports WINCER_GRD.MyGridView
Imports itextsharp.text
Imports System.Net.Http
Imports Newtonsoft.Json

Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This is the only Public field, so code outside the form can read or set it; it starts as
    ''' False.
    ''' </summary>
    Public GST As Boolean = False
    ''' <summary>
    ''' Dim at class level means Private in VB, so these Dim fields behave like the Private fields
    ''' around them.
    ''' </summary>
    Dim filename As String = Nothing
    Dim FinalFile_Path As String = Nothing
    ''' <summary>
    ''' The table is created empty with the form, so code that reads it gets a table with no columns
    ''' or rows instead of Nothing.
    ''' </summary>
    Private XML_DataTable As New DataTable
    Private StartDate1 As String = Nothing
    Private EndDate1 As String = Nothing
    Private AppendTBlList As New ArrayList
    Private PriLst As New ArrayList
    Private Seclst As New ArrayList
    Private StockItemName As String = Nothing
    Private TotRowCnt As Integer = 0
    Private Ary_TotRowCnt As New ArrayList
    Private PriFileFldOrder As New ArrayList
    Private SecFileFldOrder As New ArrayList
    Private TotalSht As New ArrayList
    Private GrpSel As New ArrayList
    Private LedSel As New ArrayList
    Private ConSel As New ArrayList
    Private Mon_Year As String = Nothing
    Private ListOfLedgers As New ArrayList
    Private Monthly_ListOfLedgers As New ArrayList
    Private Ledger As String = Nothing
    Private ContainsLedger As String = Nothing
    ''' <summary>
    ''' Each List(Of String) here sits beside an AutoCompleteStringCollection, and both start empty
    ''' when the form is created.
    ''' </summary>
    Dim lst As New List(Of String)
    Dim MySource As New AutoCompleteStringCollection()

    Dim lst1 As New List(Of String)
    Dim MySource1 As New AutoCompleteStringCollection()

    Dim lst2 As New List(Of String)
    Dim MySource2 As New AutoCompleteStringCollection()
    Private GroupByFld As String = Nothing
    Private Ary_Cond As New ArrayList
    Private Ary_Cond1 As New ArrayList
    Private Ary_Count As New ArrayList
    Private Ary_Sum As New ArrayList
    Private Ary_Avg As New ArrayList
    Private Ary_Min As New ArrayList
    Private Ary_Max As New ArrayList
    Private debitCol As String = Nothing
    Private creditCol As String = Nothing
    ''' <summary>
    ''' Assigning Nothing to an Integer yields 0 in VB, so totalCol starts at 0, the same as
    ''' TotRowCnt.
    ''' </summary>
    Private totalCol As Integer = Nothing
    Private FldName As String = Nothing
    Private Ary_AppendFileNames As ArrayList = New ArrayList
    Private Ary_VchNo As ArrayList = New ArrayList
    Private Ary_CntVchNo As ArrayList = New ArrayList
    Private SelectedLedgerName As String = Nothing
    Private Validation As String = Nothing
    Private First_ShtName As String = Nothing
    Private LedgerName1 As String = Nothing

    Private NoRecord_All As ArrayList = New ArrayList
    Private SheetFileName As String = Nothing
    Private Inv_DeletedShtName As String = Nothing
    Private Org_ShtName As String = Nothing
    Private msoffice As String = Nothing
    Private RCnt As Integer = 0
    Private LedgersListShtName As String = Nothing
    Private TrendLine_SheetName As String = Nothing

    Private ForChartRCnt_CBQty As Integer = 0
    Private ForChartRCnt_CBValue As Integer = 0
    Private ColumnarCBQty_ShtName As String = Nothing
    Private ColumnarCBQty_ShtName4Charts As String = Nothing
    Private ColumnarCBValue_ShtName As String = Nothing
    Private ColumnarCBValue_ShtName4Charts As String = Nothing

    Private LedgersListName As String = Nothing
    Private StartingDate As String = Nothing
    Private Ary_SelectedCells As New ArrayList
    Private Selected_Item As String = Nothing
    ''' <summary>
    ''' These three start as empty strings rather than Nothing, unlike most String fields here, so
    ''' an IsNothing check on them is False from the start.
    ''' </summary>
    Private OB_Qty As String = ""
    Private OB_Rate As String = ""
    Private OB_Value As String = ""
    Private StockItemTransactionCnt As Integer = 0
    Private ActSheetName As String = Nothing
    Private Ary_SelectedWorkSheetNames As New ArrayList
    Private Selected_StockItem As String = Nothing


    Dim Inv_lst As New List(Of String)
    Dim Inv_MySource As New AutoCompleteStringCollection()

    Dim Inv_lst_Parent As New List(Of String)
    Dim Inv_MySource_Parent As New AutoCompleteStringCollection()

    Dim Inv_lst_Category As New List(Of String)
    Dim Inv_MySource_Category As New AutoCompleteStringCollection()

    Private Act_SheetName As String = Nothing
    Private CurrentSheetName As String = Nothing

    ''' <summary>
    ''' Field initializers run before the constructor body, so every collection above already exists
    ''' when InitializeComponent creates the controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes MyBase.Dispose run even if disposing the components container
        ' throws.
        Try
            ' When disposing is False, other managed objects are left alone, and the Nothing check
            ' covers a container that was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

End Class
