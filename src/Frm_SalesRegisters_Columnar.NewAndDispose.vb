' Builds the sales register form by running the designer setup, and on disposal releases the
' designer's components before base cleanup.
Imports System.Windows.Forms.DataVisualization.Charting
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Partial Public Class Frm_SalesRegisters_Columnar
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Dim Ary_ListOfSelectedLedgerNames As New ArrayList

    Dim lst As New List(Of String)
    Dim MySource As New System.Windows.Forms.AutoCompleteStringCollection()
    Dim lst1 As New List(Of String)
    Dim MySource1 As New System.Windows.Forms.AutoCompleteStringCollection()

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Owned components are released only on an explicit Dispose call, not during
            ' finalization, and only if any exist.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
