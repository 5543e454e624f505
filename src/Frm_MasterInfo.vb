' Holds the state fields, constructor and disposal for a Windows Forms form; the designer-created
' component container is released when the form is disposed.
Imports System.Data.SqlClient
Imports System.Windows.Forms.DataVisualization.Charting
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private TCmpName As String = Nothing
    Private CurrentSheetName As String = Nothing
    Private SheetName As String = Nothing
    Private ActShtName4PAN As String = Nothing
    Private ActShtName4GSTIN As String = Nothing
    Private Act_SheetName_Dup As String = Nothing
    Private RowCount As Integer = 0
    Private Type As String = Nothing

    ''' <summary>
    ''' InitializeComponent must run first so the designer-built controls exist before any other
    ''' code touches the form.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes MyBase.Dispose run even if disposing the container throws.
        Try
            ' Components are disposed only on explicit disposal (disposing True), not from
            ' finalization, and only when a container was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
