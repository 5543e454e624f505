' Declares form-level state for this partial form class, builds the form's controls when it is
' created, and releases its component container when it is disposed.
Imports System.Management
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_AuditSummarise_Report
    Inherits System.Windows.Forms.Form

    Dim OB_Qty As String = ""
    Dim OB_Rate As String = ""
    Dim OB_Value As String = ""

    ''' <summary>
    ''' Every list is created with the form, so none is Nothing unless it is reassigned.
    ''' </summary>
    Dim Ary_MonthlyLedName As New ArrayList
    Dim Ary_MonthlyLedNameExp As New ArrayList

    Dim Ary_DuplicatesLedgerName As New ArrayList

    Dim Ary_SelectedCells As New ArrayList
    Dim CalcPerc As Int32 = 0


    Dim Ary_SelectedWorkSheetNames As New ArrayList

    Dim lst As New List(Of String)
    Dim MySource As New AutoCompleteStringCollection

    Dim NoRecord_All As New ArrayList

    Dim ShtArrangement As New ArrayList
    Dim LedgersCnt As Int32 = 0

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit Dispose, not from the finalizer.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This sits in Finally so the base form's cleanup still runs if releasing components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer

End Class
