' Form whose load handler picks a quick-tip key from the GSTCAAT_SelectState flag and presets the
' start and end date pickers to a financial year running from 1 April to 31 March.
Partial Public Class Frm_GSTR2
    Inherits System.Windows.Forms.Form

    Private StartDate1 As String = Nothing
    Private EndDate1 As String = Nothing

    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Btn_QuickTip As System.Windows.Forms.Button

    Private Sub Frm_GSTR2_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        ' Defined Quick Tip Part
        If GSTCAAT_SelectState = True Then
            QuickTip = "GSTR-2"
        Else
            QuickTip = "TCAAT_GSTR2"
        End If

        Try
            '///////////////////////////Date range setting part Start//////////////////////////
            Dim Y As Integer
            ' January to June keeps the current calendar year as the year-end. For example, May
            ' 2024 gives Y = 2024, while August 2024 gives Y = 2025.
            If Date.Today.Month < 7 Then
                Y = Date.Today.Year
            Else
                Y = Date.Today.Year + 1
            End If

            ' The range is 1 April of Y-1 through 31 March of Y. May 2024 therefore yields 1 Apr
            ' 2023 to 31 Mar 2024.
            Dim datetimeStart As New DateTime(Y - 1, 4, 1)
            Dim datetimeEnd As New DateTime(Y, 3, 31)


            ' Any exception raised here is caught below and ignored, and the form still loads.
            Dtp_StartDate.Value = datetimeStart
            Dtp_EndDate.Value = datetimeEnd

            '///////////////////////Date range setting part End/////////////////////////

        Catch ex As Exception

        End Try

    End Sub

End Class
