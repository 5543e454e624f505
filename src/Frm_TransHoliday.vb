' Presets the form's start and end date pickers to a twelve-month span running from April 1 to
' March 31, chosen from today's month when the form loads. It also records that span's start year
' in a form-level field.
Imports WINCER_GRD
Partial Public Class Frm_TransHoliday
    Inherits System.Windows.Forms.Form

    Friend WithEvents Col_VchType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Year of the April start date picked on load, always one less than the end year.
    ''' </summary>
    Dim TransHolStartYear As Integer

    Private Sub Frm_TransHoliday_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim intYear As Integer
            Dim dtStartDate As Date
            Dim dtEndDate As Date
            ' In months 1 to 6 the span ends this March; from month 7 on it ends next March. For
            ' example, month 5 of year Y gives April Y-1 to March Y, while month 8 gives April Y
            ' to March Y+1.
            If Date.Today.Month < 7 Then
                intYear = Date.Today.Year
            Else
                intYear = Date.Today.Year + 1
            End If
            ' Both bounds come from intYear, so the start is always exactly one year before the
            ' end.
            dtStartDate = New Date(intYear - 1, 4, 1)
            dtEndDate = New Date(intYear, 3, 31)
            Dtp_StartDate.Value = dtStartDate
            TransHolStartYear = dtStartDate.Year
            Dtp_EndDate.Value = dtEndDate
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
    End Sub
End Class
