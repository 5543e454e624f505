' Presets the start and end date pickers to an April-to-March year when the form loads, and opens
' the group summary help topic from one of three help files when the help button is clicked. The
' two handlers share no state with each other; each reads only module-level values such as
' QuickTip and the selection flags. The grid, column and radio-button fields declared here are not
' read by either handler.
Partial Public Class Frm_StockSummary
    Inherits System.Windows.Forms.Form

    Friend WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As DataGridViewTextBoxColumn
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents Column3 As DataGridViewTextBoxColumn
    Friend WithEvents Column4 As DataGridViewTextBoxColumn
    Friend WithEvents Column5 As DataGridViewTextBoxColumn
    Friend WithEvents Column6 As DataGridViewTextBoxColumn
    Friend WithEvents Column7 As DataGridViewTextBoxColumn
    Friend WithEvents Column8 As DataGridViewTextBoxColumn
    Friend WithEvents Rb_ItemWise As RadioButton
    Friend WithEvents Rb_GroupWise As RadioButton
    Friend WithEvents Label1 As Label
    Friend WithEvents DGV_Display1 As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn9 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As DataGridViewTextBoxColumn
    Friend WithEvents Dgv_StockSummary As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn22 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn23 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn24 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn25 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn26 As DataGridViewTextBoxColumn

    Private Sub Frm_StockSummary_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        QuickTip = "Group Summary"
        Try

            Dim FinYear As Integer

            ' Months January to June give FinYear the current year Y, and July onward give Y+1, so
            ' FinYear is the year whose 31 March ends the range.
            If Date.Today.Month < 7 Then
                FinYear = Date.Today.Year
            Else
                FinYear = Date.Today.Year + 1
            End If

            ' A load in September of year Y gives FinYear Y+1, so the range runs from 1 April Y to
            ' 31 March Y+1; a load in March of Y runs from 1 April Y-1 to 31 March Y.
            Dim DtpDateStartDate As New Date(FinYear - 1, 4, 1)
            Dim DtpDateToDate As New Date(FinYear, 3, 31)

            Dtp_StartDate.Value = DtpDateStartDate
            Dtp_EndDate.Value = DtpDateToDate
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click


        ' TCAAT_Pro_SelectState is checked first and wins when GSTCAAT_SelectState is also True;
        ' with neither flag set, TCAAT_gReHelpFile is used. All three branches open the same
        ' GroupSummary.html topic, so only the help file differs.
        If TCAAT_Pro_SelectState = True Then
            Help.ShowHelp(Me, gReHelpFile_TCPro, HelpNavigator.Topic, "GroupSummary.html")
        Else
            If GSTCAAT_SelectState = True Then
                Help.ShowHelp(Me, GSTCAAT_gReHelpFile, HelpNavigator.Topic, "GroupSummary.html")
            Else
                Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "GroupSummary.html")
            End If
        End If

    End Sub
End Class
