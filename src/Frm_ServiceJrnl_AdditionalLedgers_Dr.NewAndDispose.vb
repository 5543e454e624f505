Partial Public Class Frm_ServiceJrnl_AdditionalLedgers_Dr
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Dim lst As New List(Of String)()
    Dim MySource As New AutoCompleteStringCollection()
    Dim lst1 As New List(Of String)()
    Dim MySource1 As New AutoCompleteStringCollection()

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Skipped when called from the finalizer (disposing False) or when the designer
            ' created no components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' In Finally so the base form still gets disposed if components.Dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
