' Holds the state of a Windows form: a checkbox, start and end date strings, three pairs of a
' string list and an autocomplete collection, a sheet name and a selected item. The constructor
' builds the controls, and Dispose releases them.
Imports System.Math
Imports BasicFunctions.RSFixedHeader
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_StockItemWithDailyBreakUps
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Chk_NegativeClsBalance As System.Windows.Forms.CheckBox

    Dim StartDate1 As String = Nothing
    Dim EndDate1 As String = Nothing

    Dim Inv_lst As New List(Of String)
    Dim Inv_MySource As New AutoCompleteStringCollection()

    Dim Inv_lst_Parent As New List(Of String)
    Dim Inv_MySource_Parent As New AutoCompleteStringCollection()

    Dim Inv_lst_Category As New List(Of String)
    Dim Inv_MySource_Category As New AutoCompleteStringCollection()

    Dim ActSheetName As String = Nothing
    Dim Selected_Item As String = Nothing

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is always disposed, even if disposing the
        ' component container throws.
        Try
            ' Managed components are released only on an explicit dispose. The null check covers a
            ' form where components was never assigned.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
