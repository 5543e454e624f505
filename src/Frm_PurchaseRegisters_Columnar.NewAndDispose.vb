' Constructor and Dispose for the designer-built form; the class also holds string lists and
' autocomplete collections that stay alive for the form's lifetime.
Imports WINCER_GRD
Imports Newtonsoft.Json
Imports Microsoft.Office.Interop
Imports System.Drawing.Printing
Imports System.Management
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Frm_PurchaseRegisters_Columnar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent creates the designer controls, so any code touching them must come after
    ''' this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on explicit disposal, and components can be Nothing
            ' when the designer added none.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The Finally block ensures base form disposal runs even if releasing components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer

    Private Ary_ListOfSelectedLedgerNames As New ArrayList
    Dim lst As New List(Of String)
    Dim MySource As New AutoCompleteStringCollection
    Dim lst1 As New List(Of String)
    Dim MySource1 As New AutoCompleteStringCollection

End Class
