' Defines the fields and lifetime plumbing of a Windows Forms form, imported alongside Excel
' interop and the Windows Forms charting library. The constructor builds the form's controls, and
' Dispose releases the designer's component container before the base form cleans up. The
' remaining fields are instance state. Each new form starts with empty names, zero counters and
' empty lists, and that state persists until the form is disposed.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Math
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Imports c1 = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel._Worksheet
Imports Microsoft.Office.Interop.Excel._Application
Imports Microsoft.Office.Interop.Excel._Chart
Imports Microsoft.Office.Interop.Excel._Series
Imports Microsoft.Office.Interop.Excel._Workbook
Imports Microsoft.Office.Interop.Excel.XLAxisType
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Windows.Forms
Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Fields declared with Dim at class level are Private. They are shared by every method of this
    ''' class but invisible outside it.
    ''' </summary>
    Dim NoRecordFoundStatus As String = Nothing
    Dim JournalRegColumnar_Sht2Delete As String = Nothing
    Dim Ary_Extract_SelectedLedgerName As New ArrayList

    Dim LedgerName1 As String = Nothing
    Dim SparklinesCount As Integer = 0
    Dim PreviousShtName As String = Nothing
    Dim msoffice As String = Nothing
    Dim NettTrans4All_ShtName As String = Nothing
    Dim NettTrans4All_ShtNameChart As String = Nothing
    Dim Percentage4All_ShtName As String = Nothing
    Dim Percentage4All_ShtNameChart As String = Nothing
    Dim NettTrans4Exp_ShtName As String = Nothing
    Dim NettTrans4Exp_ShtNameChart As String = Nothing
    Dim NettTrans4Rev_ShtName As String = Nothing
    Dim NettTrans4Rev_ShtNameChart As String = Nothing
    Dim Percentage4Exp_ShtName As String = Nothing
    Dim Percentage4Exp_ShtNameChart As String = Nothing
    Dim Percentage4Rev_ShtName As String = Nothing
    Dim Percentage4Rev_ShtNameChart As String = Nothing
    Dim InvtTransCBQty_ShtName As String = Nothing
    Dim InvtTransCBQty_ShtNameChart As String = Nothing
    Dim InvtTransCBValue_ShtName As String = Nothing
    Dim InvtTransCBValue_ShtNameChart As String = Nothing
    ''' <summary>
    ''' The ForChartRCnt counters start at zero for every new form instance, because instance fields
    ''' are reinitialised on construction.
    ''' </summary>
    Dim ForChartRCnt_NettTrans4All As Integer = 0
    Dim ForChartRCnt_Percentage4All As Integer = 0
    Dim ForChartRCnt_NettTrans4Exp As Integer = 0
    Dim ForChartRCnt_Percentage4Exp As Integer = 0
    Dim ForChartRCnt_NettTrans4Rev As Integer = 0
    Dim ForChartRCnt_Percentage4Rev As Integer = 0
    Dim ForChartRCnt_CBQty As Integer = 0
    Dim ForChartRCnt_CBValue As Integer = 0
    ''' <summary>
    ''' These ArrayLists are created eagerly, so they are never Nothing and can be added to at once.
    ''' They hold untyped Object items.
    ''' </summary>
    Dim Ary_PrimaryGroupLedgers As New ArrayList
    Dim InvTrans_ShtName As String = Nothing
    ''' <summary>
    ''' The opening-balance strings start as "" rather than Nothing. With VB's = operator both
    ''' compare equal to "", but an Is Nothing test tells them apart.
    ''' </summary>
    Dim OB_Qty As String = ""
    Dim OB_Rate As String = ""
    Dim OB_Value As String = ""
    Dim ShtName2Delete_All As String = Nothing
    Dim ShtName2Delete_Exp As String = Nothing
    Dim ShtName2Delete_Rev As String = Nothing
    Dim MonthlyColumnarAllLedgerShtName As String = Nothing
    Dim MonthlyColumnarExpLedgerShtName As String = Nothing
    Dim MonthlyColumnarRevLedgerShtName As String = Nothing
    Dim Ary_MonthlyLedName As New ArrayList
    Dim Ary_MonthlyLedNameExp As New ArrayList
    Dim Ary_MonthlyLedNameRev As New ArrayList
    Dim Sht2Delete As String = Nothing
    Dim Ary_DuplicatesLedgerName As New ArrayList

    Dim SelectedLedgerName As String = Nothing
    Dim Validation As String = Nothing
    Dim TblName As String = Nothing

    Dim Ary_SelectedCells As New ArrayList
    Dim Selected_Item As String = Nothing
    Dim CalcPerc As Integer = 0

    Dim OpBalance As String = Nothing

    Dim Ary_SelectedWorkSheetNames As New ArrayList

    ''' <summary>
    ''' MySource is an AutoCompleteStringCollection, the type that text-box autocomplete suggestions
    ''' use. It starts empty.
    ''' </summary>
    Dim lst As New List(Of String)
    Dim MySource As New AutoCompleteStringCollection
    Dim Ledger As String = Nothing
    Dim LedgerName As String = Nothing
    Dim NoRecord_All As New ArrayList
    Dim LedgerVchSummary_Del As String = Nothing
    Dim LedgerVchSummary As String = Nothing
    Dim ShtArrangement As New ArrayList
    Dim Act_ShtName As String = Nothing
    Dim SheetFileName As String = Nothing
    Dim Org_SheetName As String = Nothing
    Dim Deleted_ShtName As String = Nothing
    Dim Deleted_ShtName1 As String = Nothing
    Dim LedgersCnt As Integer = 0
    Dim StartDate1 As String = Nothing
    Dim EndDate1 As String = Nothing
    Dim Mon_Year As String = Nothing
    Dim Org_ShtName As String = ""

    ''' <summary>
    ''' InitializeComponent must run before any control is touched, otherwise the control fields are
    ''' still Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally ensures the base form is always disposed, even if releasing the
        ' component container throws.
        Try
            ' Components are released only on an explicit Dispose (disposing True), not during
            ' finalisation. The null check covers a form whose designer created no container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
