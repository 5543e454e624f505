' Holds the form's shared fields plus its construction and disposal: the constructor builds the
' controls through InitializeComponent, and Dispose frees the components container before the base
' form cleans up.
Partial Public Class Frm_SalesReg_Basic

    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Dim lst As New List(Of String)
    Dim MySource As New AutoCompleteStringCollection

    Dim RCnt As Integer = 0

    Private XML_DataTable As New System.Data.DataTable



    Private Ary_Cond As New ArrayList
    Private Ary_Cond1 As New ArrayList

    Private Ary_Count As New ArrayList
    Private Ary_Sum As New ArrayList
    Private Ary_Avg As New ArrayList
    Private Ary_Min As New ArrayList
    Private Ary_Max As New ArrayList

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Skipped when called from finalization or when no components container exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Sits in Finally so the base form is disposed even if components.Dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
