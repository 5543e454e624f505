''' <summary>
''' A dialog that gathers trend-analysis options and hands them over through shared GlobalVariable1
''' fields rather than a return value. Both Load and OK reset those fields first, so closing without
''' OK leaves them cleared instead of holding an earlier run's choices. OK checks that each ticked
''' threshold option has text, stores status and value pairs, adds one entry per statistic checkbox,
''' records the sparkline style, then closes. Select All and Variances push their state onto other
''' checkboxes.
''' </summary>
Public Class Frm_TrendlinesOption
    Private Sub Frm_TrendlinesOption_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Cancel only closes the form, so this reset is what leaves the shared values empty after
        ' a cancelled dialog.
        GlobalVariable1.RT_CountValidationStatus = Nothing
        GlobalVariable1.RT_CountValidationNo = Nothing
        GlobalVariable1.RT_VarianceValidationStatus = Nothing
        GlobalVariable1.RT_VarianceValidationNo = Nothing
        GlobalVariable1.RT_SelectedOptionsList.Clear()
        GlobalVariable1.RT_Sparkline2Display = Nothing
    End Sub

    Private Sub btn_ok_Click(sender As Object, e As EventArgs) Handles btn_ok.Click
        ' Initiallize and Reset all the values
        GlobalVariable1.RT_CountValidationStatus = Nothing
        GlobalVariable1.RT_CountValidationNo = Nothing
        GlobalVariable1.RT_VarianceValidationStatus = Nothing
        GlobalVariable1.RT_VarianceValidationNo = Nothing
        ' The list is appended to below, and a failed check keeps the form open. Clearing here
        ' stops a second OK click from doubling the entries.
        GlobalVariable1.RT_SelectedOptionsList.Clear()
        GlobalVariable1.RT_Sparkline2Display = Nothing

        ' checking Count Occurance
        If Chk_Count_Occurrence.Checked = True Then
            ' Only an empty box is rejected, and any text is stored as typed. Every check runs
            ' before any field is written, so an early exit leaves the reset state in place.
            If txt_TrendCondtion.Text = "" Then
                MessageBox.Show("Please Enter Count Occurrence Value.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        End If

        ' checking Variences
        If Chk_Variances.Checked = True Then
            If txt_Resultcondition.Text = "" Then
                MessageBox.Show("Please Enter Variance Value.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        End If

        ' checking Count Occurance
        If Chk_Count_Occurrence.Checked = True Then
            ' The status and value pairs stay Nothing when their box is unticked, which is how the
            ' off state is passed on.
            GlobalVariable1.RT_CountValidationStatus = "CountOccurrence"
            GlobalVariable1.RT_CountValidationNo = txt_TrendCondtion.Text
        End If


        ' checking Variences
        If Chk_Variances.Checked = True Then
            GlobalVariable1.RT_VarianceValidationStatus = "Variances"
            GlobalVariable1.RT_VarianceValidationNo = txt_Resultcondition.Text
        End If

        ' Checking Count Checkbox is checked
        If Chk_Count.Checked = True Then
            ' The list always ends with six entries in this fixed order, each being the name or
            ' "No" plus the name. For example, ticking only Sum gives NoCount, Sum, NoAverage,
            ' NoMinimum, NoMaximum, NoMVF.
            GlobalVariable1.RT_SelectedOptionsList.Add("Count")
        Else
            GlobalVariable1.RT_SelectedOptionsList.Add("NoCount")
        End If

        ' Checking Sum Checkbox is checked
        If Chk_Sum.Checked = True Then
            GlobalVariable1.RT_SelectedOptionsList.Add("Sum")
        Else
            GlobalVariable1.RT_SelectedOptionsList.Add("NoSum")
        End If

        ' Checking Average Checkbox is checked
        If Chk_Average.Checked = True Then
            GlobalVariable1.RT_SelectedOptionsList.Add("Average")
        Else
            GlobalVariable1.RT_SelectedOptionsList.Add("NoAverage")
        End If

        ' Checking Minimum Checkbox is checked
        If Chk_Minimum.Checked = True Then
            GlobalVariable1.RT_SelectedOptionsList.Add("Minimum")
        Else
            GlobalVariable1.RT_SelectedOptionsList.Add("NoMinimum")
        End If

        ' Checking Maximum Checkbox is checked
        If Chk_Maximum.Checked = True Then
            GlobalVariable1.RT_SelectedOptionsList.Add("Maximum")
        Else
            GlobalVariable1.RT_SelectedOptionsList.Add("NoMaximum")
        End If

        ' Checking MVF Checkbox is checked
        If Chk_MVF.Checked = True Then
            GlobalVariable1.RT_SelectedOptionsList.Add("MVF")
        Else
            GlobalVariable1.RT_SelectedOptionsList.Add("NoMVF")
        End If

        ' Checking Sparklines Lines radio button is checked
        If rb_Lines.Checked = True Then
            GlobalVariable1.RT_Sparkline2Display = "Sparklines"
        ElseIf rb_Column.Checked = True Then
            GlobalVariable1.RT_Sparkline2Display = "Columns"
        ElseIf rb_winLoss.Checked = True Then
            GlobalVariable1.RT_Sparkline2Display = "WinLoss"
        End If

        Me.Close()
    End Sub

    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        Me.Close()
    End Sub

    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        ' Unticking Select All also clears the boxes that were ticked one by one.
        If Chk_SelectAll.Checked = True Then
            Chk_Count.Checked = True
            Chk_Sum.Checked = True
            Chk_Average.Checked = True
            Chk_Minimum.Checked = True
            Chk_Maximum.Checked = True
            Chk_MVF.Checked = True
        ElseIf Chk_SelectAll.Checked = False Then
            Chk_Count.Checked = False
            Chk_Sum.Checked = False
            Chk_Average.Checked = False
            Chk_Minimum.Checked = False
            Chk_Maximum.Checked = False
            Chk_MVF.Checked = False
        End If
    End Sub

    Private Sub Chk_Variances_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Variances.CheckedChanged
        ' Ticking Variances forces Count Occurrence on, so OK then also needs the count value.
        ' Unticking Variances leaves Count Occurrence unchanged.
        If Chk_Variances.Checked = True Then
            Chk_Count_Occurrence.Checked = True
        End If
    End Sub
End Class
