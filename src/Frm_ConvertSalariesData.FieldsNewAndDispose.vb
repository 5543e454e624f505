' Holds the form's per-instance working state: tables, string lists, file-name strings, counters
' and an autocomplete collection that the rest of this partial class shares. The constructor
' builds the designer controls, and Dispose releases the designer's component container before the
' base form cleans up.
Imports WINCER_GRD
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.CodeDom
Imports System.Drawing.Drawing2D
Imports System.Management
Imports System.Drawing.Text
Imports Microsoft.Office.Interop
Imports xlNS = Microsoft.Office.Interop.Excel
Imports System.ComponentModel

Partial Public Class Frm_ConvertSalariesData
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Dim Ary_RoundingOff_NumCol As New ArrayList
    Dim datatab As New DataTable
    Dim pmax As Integer = 0
    Dim dtPreview As New DataTable
    Private Extension As String = ""
    Private NewFileName As String = ""
    Dim copySheetName As String = ""
    Dim ActivesheetSheetName As String = ""
    Dim lstNumMoney As New List(Of String)
    Dim lstNumChars As New List(Of String)
    Dim lst1 As New List(Of String)
    Private MySource1 As New AutoCompleteStringCollection()
    Dim RowValues As New List(Of String)
    Dim pintMultiple As Integer = 0

    ''' <summary>
    ''' Field initializers above run before this body, so every list and table already exists when
    ''' the controls are created.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Managed components are released only on an explicit Dispose, not from the finalizer
            ' path.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base form is still disposed even if releasing the
            ' components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
