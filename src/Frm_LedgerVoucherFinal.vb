Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net.Mail
Imports System.Net.NetworkInformation
Imports System.Reflection.Emit
Imports System.Runtime.InteropServices.ComTypes
Imports System.Security.Cryptography
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.ApplicationServices
Imports Newtonsoft.Json
Imports WINCER_Tab.CustomTabControl


Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Required designer variable.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Dim Pre_Date1 As String = Nothing
    Dim Pre_Acc As String = Nothing
    Dim Pre_VchType As String = Nothing
    Dim Pre_VchNo As String = Nothing
    Dim Pre_DrAmt As String = Nothing
    Dim Pre_CrAmt As String = Nothing

    Dim msoffice As String = Nothing
    Dim RCnt As Integer = 0

    '' ''Added on 25012022 to include sheet name in userauthentication
    Dim LedgersListName As String = Nothing
    Dim TrendLine_SheetName As String = Nothing
    Dim ActShtName As String = Nothing
    Dim Deleted_ShtName As String = Nothing

    Dim LedgersCnt As Integer = 0 '''Added to enable edu mode on 22122021'
    Dim ActCnt As Integer = 0
    ''' <summary>
    ''' Each form instance gets its own new lists, so nothing collected here carries over to the
    ''' next time the form is opened.
    ''' </summary>
    Dim Ary_AppendFileNames As New ArrayList()
    Dim Ary_DlyAppendFileNames As New ArrayList()
    Dim Ary_VchNo As New ArrayList()
    Dim Ary_CntVchNo As New ArrayList()
    Dim SelectedLedgerName As String = Nothing
    Dim TotRowCnt As Integer = 0
    Dim Ary_TotRowCnt As New ArrayList()
    Dim StockItemName As String = Nothing
    Dim Inv_DeletedShtName As String = Nothing
    Dim First_ShtName As String = Nothing
    Dim CellValue As String = ""
    ''' <summary>
    ''' Nothing for a Char is Chr(0), not an empty character.
    ''' </summary>
    Dim R_Symbol As Char = Nothing
    ''' <summary>
    ''' Assigning Nothing to an Integer stores 0, so an unset row index reads the same as the first
    ''' row.
    ''' </summary>
    Dim sel_Rowindex As Integer = Nothing
    Dim Ary_DuplicatesLedgerName As New ArrayList()
    Dim WorksheetName As String = Nothing
    Dim responseFromTallyServer As String = Nothing
    Dim Ledger As String = Nothing
    Dim LedgerName As String = Nothing '''<--- Used in Trend Line because LegerName is used in both Txt_UsrDetails and Txt_Comp ---'''
    Dim lst As New List(Of String) ''''<--- Avoid duplicate in Excel selected in grid ---'''
    Dim MySource As New AutoCompleteStringCollection() '''<--- Populate Existing value in Combo Text Box ---'''
    Dim lst1 As New List(Of String) ''''<--- Avoid duplicate in Excel selected in grid ---'''
    Dim MySource1 As New AutoCompleteStringCollection() '''<--- Populate Existing value in Combo Text Box ---'''
    Dim lst2 As New List(Of String) ''''<--- Avoid duplicate in Excel selected in grid ---'''
    Dim MySource2 As New AutoCompleteStringCollection() '''<--- Populate Existing value in Combo Text Box ---'''
    Dim SheetFileName As String = Nothing
    Dim TblName As String = Nothing
    Dim SpecifiedLedger As String = Nothing ''''<--- Specified Ledger Parameter ---'''
    Dim Result1 As String = Nothing ''''<--- Ledger Process Condition ---'''
    Dim LedgerName1 As String = Nothing
    Dim ContainsLedger As String = Nothing ''''<--- Ledger Name Filter in Trial Balance and Ledger Sheets ---'''
    Dim Tr_Bal As String = Nothing
    Dim Tr_Led As String = Nothing
    Dim StartDate1 As String = Nothing
    Dim EndDate1 As String = Nothing
    Dim GrpSel As New ArrayList()
    Dim LedSel As New ArrayList()
    Dim ConSel As New ArrayList()
    Dim PriFileFldOrder As New ArrayList() '''<--- Arrange Field in Primary File ---'''
    Dim SecFileFldOrder As New ArrayList() '''<--- Arrange Field in Secondary File ---'''
    Dim PriLst As New ArrayList() '''<--- Primary List ---'''
    Dim Seclst As New ArrayList() '''<--- Secondary List ---'''
    Dim AppendTBlList As New ArrayList()
    Dim ShowNarr As String = Nothing
    Dim ShowExplodeFlag As String = Nothing
    Dim ShowBillWise As String = Nothing
    Dim ShowInventory As String = Nothing
    Dim Mon_Year As String = Nothing
    Dim NoRecord_All As New ArrayList()
    Dim NoRecord_Spe As New ArrayList()
    Dim EduMode As String = Nothing
    Dim SheetCount As String = Nothing
    Dim NewWorkbook As String = Nothing
    Dim Validation As String = Nothing
    Dim Org_ShtName As String = Nothing
    Dim GroupByFld As String = Nothing
    Dim Ary_Cond As New ArrayList()
    Dim Ary_Cond1 As New ArrayList()
    Dim Ary_Count As New ArrayList()
    Dim Ary_Sum As New ArrayList()
    Dim Ary_Avg As New ArrayList()
    Dim Ary_Min As New ArrayList()
    Dim Ary_Max As New ArrayList()
    Dim debitCol As String = Nothing
    Dim creditCol As String = Nothing
    ''' <summary>
    ''' Nothing becomes 0 here as well, so a column that was never set cannot be told apart from a
    ''' value of 0.
    ''' </summary>
    Dim totalCol As Integer = Nothing
    Dim FldName As String = Nothing

    ''' <summary>
    ''' InitializeComponent must run before any control on the form is used.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    ''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base Dispose always runs, even when disposing the
        ' components throws, so the form's window handle is still released.
        Try
            ' When disposing is False the call comes from the finalizer, so other managed objects
            ' may already be gone and only the base cleanup runs. components stays Nothing if the
            ' designer never created it.
            If disposing AndAlso (components IsNot Nothing) Then
                components.Dispose()
            End If
        Finally
            ' The base call has to come last, because the components disposed above may still need
            ' the form while they shut down.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
