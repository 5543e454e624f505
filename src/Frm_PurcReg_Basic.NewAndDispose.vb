Imports System.ComponentModel
Imports System.Math
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Excel = Microsoft.Office.Interop.Excel
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Drawing.Printing
Imports WINCER_GRD
Imports System.Diagnostics.Eventing
Imports System.Data.OleDb
Partial Public Class Frm_PurcReg_Basic
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Dim lst As New List(Of String)
    Dim MySource As New AutoCompleteStringCollection()
    Dim RCnt As Integer = 0
    ''' <summary>
    ''' Created with the form, so it is never Nothing, though it starts with no columns or rows.
    ''' </summary>
    Private XML_DataTable As New DataTable

    Dim Ary_Cond As New ArrayList
    Dim Ary_Cond1 As New ArrayList
    Dim Ary_Count As New ArrayList
    Dim Ary_Sum As New ArrayList
    Dim Ary_Avg As New ArrayList
    Dim Ary_Min As New ArrayList
    Dim Ary_Max As New ArrayList


    Public Sub New()
        InitializeComponent()
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form still releases its window handle and child
        ' controls even if disposing the components container throws.
        Try
            ' Managed components are released only on an explicit Dispose call, not from the
            ' finalizer, and only when a container was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
