' On load, sets the quick tip and presets the start and end date pickers to an April-to-March
' year.
Partial Public Class Frm_StockSummaryItemwiseGroup
    Inherits System.Windows.Forms.Form

    Private Sub Frm_StockSummaryItemwiseGroup_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Every branch assigns the same tip, so the selected state does not change it.
        If GlobalVariable1.GSTCAAT_SelectState = True Then
            GlobalVariable1.QuickTip = "Stock Summary"
        ElseIf GlobalVariable1.TCAAT_Pro_SelectState = True Then
            GlobalVariable1.QuickTip = "Stock Summary"
        Else
            GlobalVariable1.QuickTip = "Stock Summary"
        End If

        Try

            Dim year As Integer
            Dim StartDate As Date
            Dim EndDate As Date

            ' Before July the range ends on 31 March this year: May of year Y gives 1 April Y-1 to
            ' 31 March Y, while August of Y gives 1 April Y to 31 March Y+1.
            If System.DateTime.Today.Month < 7 Then
                year = DateTime.Today.Year
            Else
                year = DateTime.Today.Year + 1
            End If
            StartDate = New Date(year - 1, 4, 1)
            EndDate = New Date(year, 3, 31)
            ' Any exception while setting the pickers is swallowed silently.
            Dtp_StartDate.Value = StartDate
            Dtp_EndDate.Value = EndDate

        Catch ex As Exception

        End Try

    End Sub
End Class
