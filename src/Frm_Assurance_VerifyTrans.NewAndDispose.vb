' Builds the form, declares its ArrayList fields, and frees designer components on disposal.
Imports Application = Microsoft.Office.Interop.Excel.Application
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Drawing.Printing
Partial Public Class Frm_Assurance_VerifyTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each list starts empty, not Nothing, when the form is created.
    ''' </summary>
    Dim NoRecord_All As New ArrayList
    Dim ShtArrangement As New ArrayList
    Dim Ary_TotRowCnt As New ArrayList
    Dim Ary_SelectedWorkSheetNames As New ArrayList
    Dim Ary_AppendedShtName As New ArrayList

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Dispose run even if freeing the components throws.
        Try
            ' Components are freed only on explicit disposal, and skipped when none exist.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer

End Class
