Imports System.Windows.Forms.DataVisualization.Charting
Partial Public Class Frm_PANValidation
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False the call comes from a finalizer, where other managed objects
            ' must not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs even if disposing the components throws, so the form's own handles are still
            ' released.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
