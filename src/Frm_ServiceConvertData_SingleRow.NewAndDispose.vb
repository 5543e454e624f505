' Holds the form's shared fields, and builds and tears down the form. The constructor creates the
' designer controls, and Dispose releases their component container before the base form cleans
' up.
Imports System.IO

Partial Public Class Frm_ServiceConvertData_SingleRow
    Inherits System.Windows.Forms.Form

    Dim exitStatus As Boolean = False
    Dim all As Boolean = False
    Public AsXMlData As Boolean = False

    Dim datatab As New System.Data.DataTable
    Dim Extension As String = "" 'Global Variable declared for Extension of the file.
    Dim NewFileName As String = "" 'Global Variable declared for storing the name of the file.

    Dim dtPreview As New System.Data.DataTable

    Dim SumOfDt As Double = 0
    Dim SumOfCr As Double = 0
    Dim rindex As Integer = 0
    Dim lst As New List(Of String), MySource As New AutoCompleteStringCollection
    Dim lst1 As New List(Of String), MySource1 As New AutoCompleteStringCollection
    Dim pmax As Integer = 0

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on explicit disposal, not during finalization, and only
            ' when a container exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Because this sits in Finally, the base cleanup still runs if releasing the
            ' components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
