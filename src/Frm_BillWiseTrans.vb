' Declares a Windows form's per-instance state and lifetime: fields that start empty (Nothing
' strings, zero integers, new empty lists), a constructor that builds the controls, and a Dispose
' override that releases the component container before the base form cleans up.
Imports System.Net.Http
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Runtime.InteropServices
Imports WINCER_GRD
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports Microsoft.Office.Tools.Excel
Imports WINCER_PF
Imports System.Math
Partial Public Class Frm_BillWiseTrans
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Integer fields start at 0, while the String fields below start as Nothing, so code reading
    ''' them before assignment sees Nothing rather than an empty string.
    ''' </summary>
    Dim MonEndYear As Integer
    Dim AddedRowCnt As Integer

    Dim ShtReadyToAddStatus As String = Nothing
    Dim AddedBillwise_Name As String = Nothing
    Dim AddedBillwise_Type As String = Nothing
    Dim AddedBillwise_Amount As String = Nothing
    Dim AddedBillwise_CrPeriod As String = Nothing
    Dim AddedBillwise_DueDate As String = Nothing
    Dim ContainsLedger As String = Nothing
    Dim Tr_Bal As String = Nothing
    Dim Tr_Led As String = Nothing
    ''' <summary>
    ''' Each ArrayList and List is created with the form, so callers can add to it without a Nothing
    ''' check.
    ''' </summary>
    Dim SelectedVoucher1 As New ArrayList
    Dim SelectedVoucher2 As New ArrayList
    Dim GrpSel As New ArrayList
    Dim LedSel As New ArrayList
    Dim ConSel As New ArrayList
    Dim DB_Month As String = Nothing
    Dim TotalSht As New ArrayList
    Dim DB_MonthWiseShtNames As New ArrayList
    Dim Ary_SelectedCells As New System.Collections.ArrayList
    Dim DB_ConsolidateShtName As String = Nothing
    Dim DB_AppendFilesShtName As String = Nothing
    Dim NoRecordLedger As New ArrayList
    Dim lst As New List(Of String)
    Dim MySource As New AutoCompleteStringCollection()
    Dim lst1 As New List(Of String)
    Dim MySource1 As New AutoCompleteStringCollection()
    Dim lst2 As New List(Of String)
    Dim MySource2 As New AutoCompleteStringCollection()
    Dim Month_StartDate As String = Nothing
    Dim Month_EndDate As String = Nothing
    Dim Mon_Year As String = Nothing
    Dim SelectedLedgerName As String = Nothing
    Dim LedgerName1 As String = Nothing
    Dim Validation As String = Nothing
    Dim Ledger As String = Nothing
    Dim NoRecord_All As New ArrayList
    Dim responseFromTallyServer As String = Nothing
    Dim TblName As String = Nothing
    Dim Ary_TransWithoutBW As New ArrayList
    Dim DebitValueHavingNoBillWiseDetails As String = Nothing
    Dim Previous_VoucherType As String = Nothing
    Dim Previous_VoucherNumber As String = Nothing
    Dim StartDate1 As String = Nothing
    Dim EndDate1 As String = Nothing
    Dim SelectedVoucher As New ArrayList
    Dim VchType As String = Nothing
    Dim SheetFileName As String = Nothing

    ''' <summary>
    ''' InitializeComponent must run first so that controls exist before any other code touches
    ''' them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes MyBase.Dispose run even if disposing the container throws.
        Try
            ' AndAlso skips the container when it is Nothing, and disposing is False on the
            ' finalizer path, where managed objects are left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
