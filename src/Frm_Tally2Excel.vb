' Declares the controls and form-level working state of a Windows Forms dialog, and handles its
' construction and disposal. The controls include tax-type check boxes, ledger-matching inputs,
' mode radio buttons, start and end date pickers, a purchase grid, and OK, Cancel and help
' buttons. The plain fields below keep their values for the life of the form instance, so anything
' that fills them must reset them itself. The control fields have no initializer and stay Nothing
' until the constructor's InitializeComponent call assigns them.
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography.X509Certificates
Imports System.Data.OleDb
Imports System.ComponentModel
Imports Newtonsoft.Json

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_Tally2Excel
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are WithEvents, Handles clauses in this class bind to whichever control
    ''' each field currently holds.
    ''' </summary>
    Friend WithEvents Chk_IGST_Check As System.Windows.Forms.CheckBox
    Friend WithEvents Txt_IGST As System.Windows.Forms.TextBox
    Friend WithEvents Chk_CGST_Check As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Cess_Check As System.Windows.Forms.CheckBox
    Friend WithEvents Txt_Containing As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Unlike the other Chk_ fields, this is a CheckedListBox, a list with a check box per item
    ''' rather than a single check box.
    ''' </summary>
    Friend WithEvents Chk_Containing As System.Windows.Forms.CheckedListBox
    Friend WithEvents Rb_AutoLedContainsGST As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Auto As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Select As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Btn_Ok As System.Windows.Forms.Button
    Friend WithEvents Dtp_EndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Rb_Custom As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Active As System.Windows.Forms.RadioButton
    Friend WithEvents Dtp_StartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Grp_Tally As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' The column fields below belong to this grid.
    ''' </summary>
    Friend WithEvents Dgv_Purchase1 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column30 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column31 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column32 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn23 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn24 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn25 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn26 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column34 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column33 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Btn_help As Button
    Friend WithEvents Btn_QuickTip As Button

    ''' <summary>
    ''' VB's = operator treats a Nothing string as equal to "", so this field and LedgerName compare
    ''' the same when empty, although methods such as .Length fail on Nothing.
    ''' </summary>
    Dim Contains_LedgerName As String = Nothing
    Dim LedgerName As String = ""
    Dim Amount As String = ""
    ''' <summary>
    ''' ArrayList stores items as Object, so values read back from these lists need converting
    ''' before arithmetic or string use.
    ''' </summary>
    Dim AryAmount As New ArrayList
    Dim AryParticulars As New ArrayList

    ''' <summary>
    ''' These counters start at zero. The Double totals below have no initializer and also default
    ''' to 0.0.
    ''' </summary>
    Dim RowCnt1 As Integer = 0
    Dim Supplier1 As Integer = 0
    Dim NoInvoices1 As Integer = 0
    Dim TransVal1 As Double
    Dim TaxVal1 As Double
    Dim IGST1 As Double
    Dim CGST1 As Double
    Dim SGST1 As Double
    Dim Cess1 As Double

    Dim MasterDetailsName As String = Nothing
    Dim StartDate1 As String = Nothing
    Dim EndDate1 As String = Nothing
    Dim ContainsLedger As String = Nothing

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if disposing the component
        ' container throws.
        Try
            ' When disposing is False, managed objects are left alone. The components field may
            ' also be Nothing, so it is checked first.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
