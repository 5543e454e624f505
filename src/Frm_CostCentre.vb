' Declares a Windows Forms window's per-instance state and handles its construction and disposal.
' The constructor builds the designer controls through InitializeComponent. Dispose releases the
' designer's component container and then always hands off to the base form. Each field starts as
' an empty collection, Nothing or zero when the form is created, and lasts as long as the form
' instance. Importing the Excel enumeration types lets their members be written by bare name
' rather than fully qualified.
Imports System.Threading.Thread
Imports System.Security.Permissions
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel.XlDirection
Imports Microsoft.Office.Interop.Excel.XlDVType
Imports Microsoft.Office.Interop.Excel.XlBordersIndex
Imports Microsoft.Office.Interop.Excel.XlLineStyle
Imports Microsoft.Office.Interop.Excel.XlPageOrientation
Imports Microsoft.Office.Interop.Excel.XlFileFormat
Imports Microsoft.Office.Interop.Excel.XlHAlign
Imports Microsoft.Office.Interop.Excel.XlToolbarProtection
Imports Microsoft.Office.Interop.Excel.XlSheetType
Imports Microsoft.Office.Interop.Excel.XlChartType
Imports Microsoft.Office.Interop.Excel.XlSortOrder
Imports Microsoft.Office.Interop.Excel.XlSortOrientation
Imports Microsoft.Office.Interop.Excel.XlSortDataOption
Imports System.IO.File
Imports System.Diagnostics
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Globalization.CultureInfo

Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These ArrayLists are created empty with the form, so code can add to them straight away
    ''' without a null check, but they keep their contents for the form's lifetime unless cleared.
    ''' </summary>
    Dim Ary_TransWithoutCC As New ArrayList
    Dim Ary_TransWithoutCC_Ext As New ArrayList
    Dim Ary_TransWithoutCC_Month As New ArrayList
    Dim Ary_SelectedCostCentreList As New ArrayList
    ''' <summary>
    ''' The String fields start as Nothing, not an empty string, so any comparison or string method
    ''' used on them before assignment must allow for a null value.
    ''' </summary>
    Dim DebitValueHavingNoCostCentre As String = Nothing
    Dim Previous_VoucherType As String = Nothing
    Dim Previous_VoucherNumber As String = Nothing
    Dim msoffice As String = Nothing
    Dim TrendLine_SheetName As String = Nothing
    Dim RCnt As Integer = 0
    Dim LedgersListName As String = Nothing
    Dim responseFromTallyServer As String = Nothing
    Dim List_CostCentre As String = Nothing
    Dim SheetFileName As String = Nothing
    Dim TblName As String = Nothing
    Dim LedgerName As String = Nothing
    Dim Ledger As String = Nothing
    ''' <summary>
    ''' Each List(Of String) is declared next to an AutoCompleteStringCollection, giving three list
    ''' and completion-source pairs that start empty.
    ''' </summary>
    Dim lst As New List(Of String)
    Dim MySource As New AutoCompleteStringCollection
    Dim lst1 As New List(Of String)
    Dim MySource1 As New AutoCompleteStringCollection
    Dim lst2 As New List(Of String)
    Dim MySource2 As New AutoCompleteStringCollection
    Dim SelectedVoucher As New ArrayList
    Dim SelectedVoucher1 As New ArrayList
    Dim SelectedVoucher2 As New ArrayList
    Dim GrpSel As New ArrayList
    Dim LedSel As New ArrayList
    Dim ConSel As New ArrayList
    Dim Result As String = Nothing
    Dim LedgerName1 As String = Nothing
    Dim LedgerName2 As String = Nothing
    Dim Tr_Bal As String = Nothing
    Dim Tr_Led As String = Nothing
    Dim PriFileFldOrder As New ArrayList
    Dim SecFileFldOrder As New ArrayList
    Dim PriLst As New ArrayList
    Dim Seclst As New ArrayList
    Dim AppendTBlList As New ArrayList
    Dim NoRecordLedger As New ArrayList
    Dim ContainsLedger As String = Nothing
    Dim StartDate1 As String = Nothing
    Dim EndDate1 As String = Nothing
    Dim Mon_Year As String = Nothing
    Dim EduMode As String = Nothing
    Dim SheetCount As String = Nothing
    Dim NewWorkbook As String = Nothing
    Dim Org As String = Nothing
    Dim Dup As String = Nothing
    Dim VchType As String = Nothing
    Dim AryLedgerName As New ArrayList
    Dim TotalSht As New ArrayList
    Dim C_Centres As String = Nothing
    Dim CC_Parent As String = Nothing
    Dim CC_Parent1 As String = Nothing
    Dim CC_Parent2 As String = Nothing
    Dim CC_Parent3 As String = Nothing
    Dim Ary_ListOfCC As New ArrayList
    Dim Ary_CostCentre As New ArrayList
    Dim M_Ary_CostCentre As New ArrayList
    Dim StartYear As String = Nothing
    Dim EndYear As String = Nothing
    Dim CrushTally As String = Nothing
    Dim GroupByFld As String = Nothing
    Dim Ary_Cond As New ArrayList
    Dim Ary_Cond1 As New ArrayList
    Dim Ary_Count As New ArrayList
    Dim Ary_Sum As New ArrayList
    Dim Ary_Avg As New ArrayList
    Dim Ary_Min As New ArrayList
    Dim Ary_Max As New ArrayList
    Dim debitCol As String = Nothing
    Dim creditCol As String = Nothing
    ''' <summary>
    ''' Assigning Nothing to an Integer in Visual Basic gives its default value, so totalCol starts
    ''' at 0, unlike the String fields beside it.
    ''' </summary>
    Dim totalCol As Integer = Nothing
    Dim FldName As String = Nothing

    ''' <summary>
    ''' InitializeComponent must run before the form or its controls are used, because it is what
    ''' creates them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block ensures the base class disposes the form's own resources even if
        ' disposing the components throws.
        Try
            ' Components are disposed only on an explicit Dispose call, not during finalization,
            ' and only if the designer actually created a container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
