' Declares the form-wide state (data tables, string lists, autocomplete sources and three
' event-wired combo boxes) and supplies the constructor and Dispose override. Field initializers
' run before the constructor body, so every field already exists when InitializeComponent builds
' the designer controls.
Imports System.ComponentModel
Imports iTextSharp.text.pdf
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Win32.TaskScheduler
Imports Microsoft.Win32.TaskScheduler.RegistryKeyTrigger
Imports Microsoft.Win32.TaskScheduler.SessionStateChangeTrigger
Imports Mixpanel
Imports Microsoft.Office.Interop.Excel.XlBorderWeight

Partial Public Class Frm_SalesData
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Private Ary_RoundingOff_NumCol As ArrayList = New ArrayList
    Private exitStatus As Boolean = False
    Dim all As Boolean = False
    Public AsXMlData As Boolean = False

    Dim datatab As New System.Data.DataTable
    Private Extension As String = ""
    Private NewFileName As String = ""
    Private dtPreview As New System.Data.DataTable
    Private dt As New System.Data.DataTable
    Dim rindex As Integer = 0
    Dim pmax As Integer = 0
    Private copySheetName As String = ""
    Dim ActivesheetSheetName As String = ""

    Dim lst1 As New List(Of String)()
    Dim MySource1 As New AutoCompleteStringCollection()

    Dim lst As New List(Of String)()
    Dim MySource As New AutoCompleteStringCollection()

    ''' <summary>
    ''' WithEvents lets methods with Handles clauses receive these combo boxes' events; reassigning
    ''' the field moves that wiring to the new instance.
    ''' </summary>
    Private WithEvents Dgv_MultiCols As New ComboBox
    Private WithEvents Dgv_SegCGSTSGST As New ComboBox
    Private WithEvents Dgv_SegIGST As New ComboBox

    Dim lstGSTIGST As New List(Of String)
    Dim lstIGSTCess As New List(Of String)
    Dim lstGST As New List(Of String)
    Dim lstCGST As New List(Of String)
    Dim lstSGST As New List(Of String)
    Dim lstCess As New List(Of String)
    Dim lstIGST As New List(Of String)
    Private Ary_Row2DeleteInCC As ArrayList = New ArrayList()
    Dim RowValues As New List(Of String)
    Dim pintMultiple As Integer = 0

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False the call comes from finalization, so managed components are
            ' left alone; components stays Nothing if the designer created none.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs in Finally so the base form is disposed even if components.Dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
