' Holds form-level state for a Windows Forms dialog that runs inside an Excel add-in and talks to
' Excel through the interop Application object. The many fields (strings, counters, lists and a
' DataTable) live at class scope so that every method of the form reads and writes the same
' values. The constructor builds the designer controls, and Dispose frees the designer's component
' container before the base form cleanup.
Imports Microsoft.Office
Imports Excel = Microsoft.Office.Interop.Excel
Imports Word = Microsoft.Office.Interop.Word
Imports exApp = Microsoft.Office.Interop.Excel.Application
Imports Microsoft.Office.Interop
Imports System.Math
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports System.Management
Imports Microsoft.Win32
Imports Microsoft.Office.Interop.Word
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.Net.Http

Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

    Dim Ledger As String = Nothing
    Dim SelectedLedgerNames As String = Nothing
    Dim MonthName As String = Nothing
    Dim Month_StartDate As String = Nothing
    Dim Month_EndDate As String = Nothing
    Dim Mon_Year As String = Nothing
    Dim MonEndYear As Integer
    ''' <summary>
    ''' Each collection field is created with New per form instance, so it starts empty rather than
    ''' Nothing.
    ''' </summary>
    Dim lst As New List(Of String)
    Dim MySource As New AutoCompleteStringCollection
    Dim msoffice As String = Nothing
    Dim RCnt As Integer = 0
    Dim LedgersListName As String = Nothing

    Dim TrendLine_SheetName As String = Nothing


    Dim filename As String = Nothing

    Dim FinalFile_Path As String = Nothing
    Dim XML_DataTable As New DataTable

    Dim StartDate1 As String = Nothing
    Dim EndDate1 As String = Nothing
    Dim Deleted_ShtName As String = Nothing
    Dim Org_SheetName As String = Nothing
    Dim Sht2Delete As String = Nothing
    Dim listOfAccounts As New List(Of String)
    Dim FinalCnt As Integer = 0
    Dim ColCnt As Integer = 0
    Dim SummaryCellRng As Integer = 0
    Dim EC_ShtRowCnt As Integer = 0
    Dim Ary_TotalSalesItems As New ArrayList
    Dim EC_ShtName As String = Nothing
    Dim ContainsLedger As String = Nothing
    Dim ShtLookUp As String = Nothing
    Dim SalesColumnarOrgSht As String = Nothing
    ''' <summary>
    ''' Field initializers run when the form is constructed, so this captures the Excel Application
    ''' hosting the add-in once, before InitializeComponent runs.
    ''' </summary>
    Dim xlApp As Microsoft.Office.Interop.Excel.Application = Globals.ThisAddIn.Application

    Dim GSTR2_SalesSht As String = Nothing
    Dim Contains_LedgerName As String = Nothing
    Dim AryGSTR2_MatchingFld As New ArrayList
    Dim Matching_ShtName As String = Nothing
    Dim ShtName1 As String = Nothing
    Dim Validation As String = Nothing
    Dim LedgerName As String = ""
    Dim Amount As String = ""
    Dim AryAmount As New ArrayList
    Dim AryParticulars As New ArrayList
    Dim Ary_LedgerName As New ArrayList
    Dim Ary_IGST As New ArrayList
    Dim Ary_CGST As New ArrayList
    Dim Ary_SGST As New ArrayList
    Dim Ary_Cess As New ArrayList
    Dim Ary_IGST_Amt As New ArrayList
    Dim Ary_CGST_Amt As New ArrayList
    Dim Ary_SGST_Amt As New ArrayList
    Dim Ary_Cess_Amt As New ArrayList
    Dim Ary_Rate As New ArrayList
    Dim RowCnt1 As Integer = 0
    Dim Supplier1 As Integer = 0
    Dim NoInvoices1 As Integer = 0
    Dim Result As String = Nothing
    Dim InventoryEnabledStatus As String = Nothing
    Dim GroupByFld As String = Nothing
    Dim Ary_Cond As New ArrayList
    Dim Ary_Cond1 As New ArrayList
    Dim Ary_Count As New ArrayList
    Dim Ary_Sum As New ArrayList
    Dim Ary_Avg As New ArrayList
    Dim Ary_Min As New ArrayList
    Dim Ary_Max As New ArrayList

    'Variables for Debit credit columns check
    Dim debitCol As String = Nothing
    Dim creditCol As String = Nothing
    ''' <summary>
    ''' Assigning Nothing to an Integer yields 0, so totalCol starts at zero like the other
    ''' counters.
    ''' </summary>
    Dim totalCol As Integer = Nothing
    Dim FldName As String = Nothing

    ''' <summary>
    ''' With no As clause these are typed as Object, so any member access on them is late-bound.
    ''' </summary>
    Dim objAdCon = Nothing
    Dim objAdRs = Nothing
    Dim qt As Microsoft.Office.Interop.Excel.QueryTable

    ''' <summary>
    ''' Container that designer-generated code may fill; it is Nothing if no components were added.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' InitializeComponent must run here so controls exist before any event handler touches them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Marks the method so the debugger steps over it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        ' The Finally guarantees base disposal runs even if disposing the components throws.
        Try
            ' Managed components are released only on an explicit Dispose (disposing True), not
            ' from a finalizer.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try

    End Sub

End Class
