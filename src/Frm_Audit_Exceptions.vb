Imports Microsoft.Office.Interop
Imports T_CAAT.ClsMixPanel
Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Controls exist only after InitializeComponent, so any setup that touches them must come
    ''' after this call.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False the call comes from the finalizer, and other managed objects
            ' must not be touched then. The components container stays Nothing when the designer
            ' added no components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Base cleanup sits in Finally so it still runs if disposing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private OB_Qty As String = ""
    Private OB_Rate As String = ""
    Private OB_Value As String = ""
    ''' <summary>
    ''' These lists are created along with the form, so items can be added without allocating them
    ''' first.
    ''' </summary>
    Private Ary_SelectedWorkSheetNames As ArrayList = New ArrayList
    Private Ary_SelectedCells As New ArrayList
    Private StartingDate As String = Nothing 'START DATE OF THE STOCK ITEM ENTERED IN COMPANY CREATION..
    Private Selected_StockItem As String = Nothing 'SELECTED STOCK ITEM THROUGH COMBO BOX
    Private EmptyStatus As New ArrayList 'STORING THE RAISE FLAG REASON ON WHICH EMPTY STATUS OF THE STOCK ITEM IS MAINTAINED..
    Private CountOfStockItems As Integer = 0
    Private Ary_FixedAssetsPurchasedDuringYearLedgers As New ArrayList
    Private Ary_SundryDebtorsLedgers As New ArrayList
    Private Ary_SundryCreditorsLedgers As New ArrayList
    Private Ary_SalesAccountLedgers As New ArrayList
    Private ActualShtName As String = Nothing
    Private ActCnt As Integer = 0
    Private Selected_Item As String = Nothing
    Private SelectedLedgerName As String = Nothing
    Private Validation As String = Nothing 'VALIDATE THE EXISTANCE OF WS FOR PARTICULAR VOUCHER(NET-INCOME/NET-LOSS)..
    Private NoRecord_All As New ArrayList 'VALIDATE THE EXISTANCE OF WS FOR DISPLAY PURPOSE ON IF "ALL" (NET-INCOME/NET-LOSS) IS SELECTED..
    Private TblName As String = Nothing
    ''' <summary>
    ''' A Dim at class level is Private, the same as the fields around it.
    ''' </summary>
    Dim msoffice As String = Nothing
    Private Ary_ListOfLedgers As New ArrayList
    Private Ledger As String = Nothing
    Private Tr_Led As String = Nothing
    Private Tr_Bal As String = Nothing
    Private Org As String = Nothing
    Private CurrentSheetName As String = Nothing
    Private LedgerName1 As String = Nothing, LedgerName2 As String = Nothing
    Private ShtArrangement As New ArrayList
    Private Act_ShtName As String = Nothing
    Private SheetFileName As String = Nothing
    Private Org_SheetName As String = Nothing
    Private Deleted_ShtName As String = Nothing
    Private Deleted_ShtName1 As String = Nothing
    Private LedgersCnt As Integer = 0
    Private StartDate1 As String = Nothing
    Private EndDate1 As String = Nothing
    Private Mon_Year As String = Nothing
    Private Mon_YearEnd As String = Nothing
End Class
