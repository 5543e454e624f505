' Holds the per-instance state of this form: counters, lists, tables, strings and autocomplete
' sources that the form's other methods share. The constructor builds the designer controls, and
' Dispose releases the designer's component container before the base form cleans up.
Imports System.Security.Cryptography
Imports Microsoft.Office.Core
Imports MicroApp.NumToWord.Modules
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Imports Newtonsoft.Json.Linq
Imports System.Math
Imports System.Data.OleDb
Partial Public Class Frm_ServicesConvertData
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Dim Ary_RoundingOff_NumCol As New ArrayList
    Dim Row2AddForDeletion4Dr As Integer = 0
    Dim Row2AddForDeletion4Cr As Integer = 0
    Dim Ary_MandatoryDataVerification As New ArrayList
    Dim Ary_DuplicateColumnNames As New ArrayList
    ''' <summary>
    ''' Each field initializer runs per instance, so every open form gets its own empty tables and
    ''' lists.
    ''' </summary>
    Dim datatab As New DataTable
    Dim pmax As Integer = 0
    Dim dtPreview As New DataTable
    Dim Extension As String = ""
    Dim NewFileName As String = ""
    Dim copySheetName As String = ""
    Dim ActivesheetSheetName As String = ""
    Dim lst1 As New List(Of String)
    Dim MySource1 As New AutoCompleteStringCollection()
    Dim lst As New List(Of String)
    Dim MySource As New AutoCompleteStringCollection()
    Dim Ary_Row2DeleteInCC As New ArrayList
    Dim RowValues As List(Of String) = New List(Of String)()
    Dim pintMultiple As Integer = 0

    ''' <summary>
    ''' InitializeComponent runs first so that the designer-created controls exist before any other
    ''' code uses them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The components container is disposed only on an explicit Dispose call, and only when
            ' the designer created one. During finalization it is left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The Finally block makes sure the base form's cleanup still runs even if disposing
            ' the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
