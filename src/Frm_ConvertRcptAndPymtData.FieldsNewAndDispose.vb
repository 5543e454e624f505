' Holds the form's working state as instance fields, builds its controls through the designer's
' InitializeComponent, and releases the designer component container on disposal. Every field has
' an initializer, so each new form starts with empty lists, tables and autocomplete collections,
' zero counters and the string fields at their initial values.
Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices.Marshal
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Partial Public Class Frm_ConvertRcptAndPymtData
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Private Ary_RoundingOff_NumCol As ArrayList = New ArrayList
    Dim TransIdHavingDuplicates As String = "Yes"
    Dim datatab As New DataTable
    Dim pmax As Integer = 0
    Dim dtPreview As New System.Data.DataTable

    Dim Extension As String = ""
    Dim NewFileName As String = ""
    Dim copySheetName As String = ""
    Dim ActivesheetSheetName As String = ""

    Dim lst1 As New List(Of String)

    Private MySource1 As New AutoCompleteStringCollection()
    Dim lst As New List(Of String)
    Private MySource As New AutoCompleteStringCollection()
    Dim lst_Pymt As New List(Of String)
    Private MySource_Pymt As New AutoCompleteStringCollection()
    Dim lst_Rct As New List(Of String)
    Private MySource_Rct As New AutoCompleteStringCollection()
    Dim Ary_Row2DeleteInCC As ArrayList = New ArrayList
    Dim RowValues As New List(Of String)
    Dim pintMultiple As Integer = 0

    ''' <summary>
    ''' InitializeComponent has to run here so the designer's controls exist before anything else on
    ''' the form uses them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base Form disposal still runs even if disposing the component
        ' container throws.
        Try
            ' The container is disposed only on an explicit Dispose call; when disposing is False,
            ' managed objects are left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
