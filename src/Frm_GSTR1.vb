' Windows form whose constructor builds its controls and whose disposal releases the component
' container before the base form cleans up.
Partial Public Class Frm_GSTR1
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Dim AryAmount As New ArrayList
    Dim AryParticulars As New ArrayList
    Dim RowCount As Integer = 0
    ''' <summary>
    ''' Starts as Nothing, like both date strings below.
    ''' </summary>
    Dim Type As String = Nothing
    Dim StartDate1 As String = Nothing
    Dim EndDate1 As String = Nothing

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally ensures MyBase.Dispose still runs if disposing components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
