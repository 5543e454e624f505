' Partial Windows Form that holds a designer component container and two parallel sets of column,
' row and count fields. The constructor runs InitializeComponent, and Dispose releases the
' container before the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_Sparklines
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ' Define variables 
    Dim debitCol As String = Nothing
    Dim creditCol As String = Nothing
    ''' <summary>
    ''' Assigning Nothing to an Integer stores 0, so totalCol starts at zero.
    ''' </summary>
    Dim totalCol As Integer = Nothing
    Dim MinusCol As Integer
    Dim OtherCol As Integer
    Dim row As Long
    Dim column As Integer
    Dim column_Name As String
    Dim n As Integer
    Dim d_n As Integer
    Dim c_n As Integer
    Dim TotColCnt As Integer = 0
    ''' <summary>
    ''' Second set of the same fields, each name ending in 1.
    ''' </summary>
    Dim debitCol1 As String = Nothing
    Dim creditCol1 As String = Nothing
    Dim totalCol1 As Integer = Nothing
    Dim MinusCol1 As Integer
    Dim OtherCol1 As Integer
    Dim row1 As Long
    Dim column1 As Integer
    Dim column_Name1 As String
    Dim n1 As Integer
    Dim d_n1 As Integer
    Dim c_n1 As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are disposed only on an explicit dispose call and only when the container
            ' exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This sits in Finally so the base form is still disposed if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
