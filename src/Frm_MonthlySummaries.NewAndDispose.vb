' Holds the form's working state in per-instance fields, and pairs building the designer controls
' at construction with releasing the designer's component container at disposal.
Partial Public Class Frm_MonthlySummaries
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Dim OB_Qty As String = ""
    Dim OB_Rate As String = ""
    Dim OB_Value As String = ""

    Dim Ary_MonthlyLedName As New ArrayList
    Dim Ary_MonthlyLedNameExp As New ArrayList
    Dim Ary_DuplicatesLedgerName As New ArrayList
    Dim Ary_SelectedCells As New ArrayList

    Dim CalcPerc As Integer = 0

    Dim Ary_SelectedWorkSheetNames As New ArrayList


    Dim lst As New List(Of String)
    Dim MySource As New AutoCompleteStringCollection()

    Dim NoRecord_All As New ArrayList

    Dim ShtArrangement As New ArrayList

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only when disposing is True and a container exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This runs in Finally, so base cleanup still happens even if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
