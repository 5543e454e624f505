' Sets up and drives the sparkline options form. On load it picks a QuickTip text from the global
' select-state flags. It then fills the base-column list from gCFStr, and fills the credit and
' debit lists with the same gCFNum and gCFMoney columns. Entering the range box opens an Excel
' range prompt and writes the chosen address back into the form. The other handlers keep checkbox
' and group states consistent. They also share Excel's DisplayAlerts and ScreenUpdating settings,
' which cancelling turns back on.
Imports System.Resources
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_Sparklines
    Inherits System.Windows.Forms.Form

    Private Sub Frm_Sparklines_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The first true flag in this order decides the text. TCAAT and AutoTCAAT get
        ' "Sparklines", and every other case, including no flag set, gets "for Sparklines".
        If eCAAT_Pro_SelectState = True Then
            QuickTip = "for Sparklines"
        ElseIf GSTCAAT_SelectState = True Then
            QuickTip = "for Sparklines"
        ElseIf eCAAT_BI_SelectState = True Then
            QuickTip = "for Sparklines"
        ElseIf TCAAT_SelectState = True Then
            QuickTip = "Sparklines"
        ElseIf AutoTCAAT_SelectState = True Then
            QuickTip = "Sparklines"
        Else
            QuickTip = "for Sparklines"
        End If

        Try
            Dim I, J As Integer

            Try
                Me.cb_BaseColumn.Items.Clear()

            Catch ex As Exception

            End Try

            ' If gCFStr is empty, no column is selected below. The default trend and result
            ' values are still set.
            For I = 0 To gCFStr.Count - 1
                Me.cb_BaseColumn.Items.Add(gCFStr.Item(I))
            Next

            If Me.cb_BaseColumn.Items.Count > 0 Then Me.cb_BaseColumn.SelectedIndex = 0

            ' The integer 0 is implicitly converted to the string "0".
            Me.txt_TrendCondtion.Text = 0
            Me.txt_Resultcondition.Text = "25"
        Catch ex As Exception

        End Try

        Try
            cmb_CreditColumn.Items.Clear()
            cmb_DebitColumn.Items.Clear()
            Try
                Dim I, J As Integer
                ' Numeric columns are added before money columns in both lists, so a given index
                ' names the same column in each.
                For I = 0 To gCFNum.Count - 1

                    cmb_CreditColumn.Items.Add(gCFNum.Item(I))
                    cmb_DebitColumn.Items.Add(gCFNum.Item(I))
                Next
                For J = 0 To gCFMoney.Count - 1

                    cmb_CreditColumn.Items.Add(gCFMoney.Item(J))
                    cmb_DebitColumn.Items.Add(gCFMoney.Item(J))
                Next

                ' If neither source has columns, setting index 0 on an empty list throws. The
                ' inner Catch swallows it, leaving both lists empty with no selection.
                Me.cmb_CreditColumn.SelectedIndex = 0
                Me.cmb_DebitColumn.SelectedIndex = 0

            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try

    End Sub

    Private Sub StartingRangeData()
        Dim rng As Excel.Range = Nothing

        Globals.ThisAddIn.Application.DisplayAlerts = True

        Try
            ' Type 8 makes the InputBox return a Range. Cancelling returns False, which cannot
            ' convert to a Range, so the Catch leaves rng as Nothing and the sub exits.
            rng = Globals.ThisAddIn.Application.InputBox("Please select the range for sparklines.", "Specify Range", , , , , , 8)
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.DisplayAlerts = True
        If rng Is Nothing Then
            Exit Sub
        End If

        ' Dollar signs are stripped, so "$A$1:$C$5" is shown as "A1:C5".
        Me.txt_selectRange.Text = rng.Address().Replace("$", "")
        ' These settings stay off only after a successful selection. The Enter handler switches
        ' screen updating back on, but alerts remain off until the form is cancelled.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
    End Sub

    ''' <summary>
    ''' Fires every time the box gains focus, so tabbing into it reopens the range prompt.
    ''' </summary>
    Private Sub txt_selectRange_Enter(sender As Object, e As EventArgs) Handles txt_selectRange.Enter
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

        StartingRangeData()

        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub

    Private Sub Chk_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_SelectAll.Click
        Try
            ' In a Click handler, Checked already holds the new state, so the six summary boxes
            ' follow it.
            If Me.Chk_SelectAll.Checked = True Then
                Me.Chk_Count.Checked = True
                Me.Chk_Sum.Checked = True
                Me.Chk_Average.Checked = True
                Me.Chk_Maximum.Checked = True
                Me.Chk_Minimum.Checked = True
                Me.Chk_MVF.Checked = True
            ElseIf Me.Chk_SelectAll.Checked = False Then
                Me.Chk_Count.Checked = False
                Me.Chk_Sum.Checked = False
                Me.Chk_Average.Checked = False
                Me.Chk_Maximum.Checked = False
                Me.Chk_Minimum.Checked = False
                Me.Chk_MVF.Checked = False
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub Rb_DisplayForm_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_DisplayForm.CheckedChanged
        If Me.Rb_DisplayForm.Checked = True Then
            ' TrendChartDisplayForm is a shared flag. While it is True, the worksheet and position
            ' groups cannot be edited.
            TrendChartDisplayForm = True
            Me.grp_Selworksheet.Enabled = False
            Me.Grp_SelPos.Enabled = False
        Else
            TrendChartDisplayForm = False
            Me.grp_Selworksheet.Enabled = True
            Me.Grp_SelPos.Enabled = True

        End If
    End Sub

    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click

        SavedTemplate_ModifiedStatus = "False"
        ' Excel alerts and screen updating are restored after the form closes, whatever state an
        ' earlier range selection left them in.
        Me.Close()
        GC.Collect()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub rb_Chart_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Chart.CheckedChanged
        Try
            If Me.rb_Chart.Checked = True Then

                Me.Grp_ChartOptions.Visible = True
                Me.grp_Selworksheet.Visible = True
                Me.Grp_SelPos.Visible = True
                Me.grp_chart.Visible = True
                ' Unchecking rb_Chart hides the chart groups but does not show Grp_Sparklines
                ' again.
                Me.Grp_Sparklines.Visible = False
            Else
                Me.Grp_ChartOptions.Visible = False
                Me.grp_Selworksheet.Visible = False
                Me.Grp_SelPos.Visible = False
                Me.grp_chart.Visible = False

            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
