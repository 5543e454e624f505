' Prepares the GSTR-1 form when it loads: it picks the QuickTip key from the GSTCAAT_SelectState
' flag, then presets the start and end date pickers to a financial year running from April 1 to
' March 31. The WithEvents fields hold two grids, their text columns and a QuickTip button.
Partial Public Class Frm_GSTR1
    Inherits System.Windows.Forms.Form

    Friend WithEvents DataGridViewTextBoxColumn91 As DataGridViewTextBoxColumn
    Friend WithEvents Dgv_EXPR As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn92 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn93 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn94 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn98 As DataGridViewTextBoxColumn
    Friend WithEvents Column20 As DataGridViewTextBoxColumn
    Friend WithEvents Column21 As DataGridViewTextBoxColumn
    Friend WithEvents Column22 As DataGridViewTextBoxColumn
    Friend WithEvents Column23 As DataGridViewTextBoxColumn
    Friend WithEvents Column24 As DataGridViewTextBoxColumn
    Friend WithEvents Dgv_EXEMP As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn100 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn101 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn102 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn103 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn53 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn65 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn66 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn67 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn68 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn69 As DataGridViewTextBoxColumn
    Friend WithEvents Btn_QuickTip As Button

    Private Sub Frm_GSTR1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' QuickTip is set before the Try, so it is assigned even if the date setup below fails.
        If GSTCAAT_SelectState = True Then
            QuickTip = "GSTR-1"
        Else
            QuickTip = "TCAAT_GSTR1"
        End If
        Try
            Dim currentYear As Integer

            ' The year in which the range ends switches in July, not April. For example, in June
            ' of year Y the range is April 1 of Y-1 to March 31 of Y; from July on it is April 1
            ' of Y to March 31 of Y+1.
            If DateTime.Today.Month < 7 Then
                currentYear = DateTime.Today.Year
            Else
                currentYear = DateTime.Today.Year + 1
            End If

            ' Construct start and end dates
            Dim startDate As New DateTime(currentYear - 1, 4, 1) ' April 1 of the previous year
            Dim endDate As New DateTime(currentYear, 3, 31) ' March 31 of the current year

            ' Set DateTimePicker values
            Dtp_StartDate.Value = startDate
            ' If a picker rejects its value, for example because it lies outside MinDate or
            ' MaxDate, the empty Catch drops the error. The start picker may already be set while
            ' the end picker keeps its earlier value.
            Dtp_EndDate.Value = endDate
        Catch ex As Exception
        End Try

    End Sub
End Class
