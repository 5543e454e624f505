Partial Public Class Frm_DailyBreakup
    Inherits System.Windows.Forms.Form

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False, the call comes from the finalizer and managed objects must
            ' not be touched; components stays Nothing if the designer added none.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Finally ensures the base Form disposes even if disposing the component container
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer

    Dim lst As New List(Of String)
    Dim MySource As New AutoCompleteStringCollection
    Dim Inv_lst As New List(Of String)
    Dim Inv_MySource As New AutoCompleteStringCollection
    Dim Inv_lst_Parent As New List(Of String)
    Dim Inv_MySource_Parent As New AutoCompleteStringCollection
    Dim Inv_lst_Category As New List(Of String)
    Dim Inv_MySource_Category As New AutoCompleteStringCollection
End Class
