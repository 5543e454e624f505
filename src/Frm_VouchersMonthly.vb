''' <summary>
''' Collects which months of voucher data to process and how to save the output, and stores the
''' choices in shared fields on GlobalVariable1 for code that runs after the form closes. Load
''' empties the month list. OK checks that at least one month is ticked and rebuilds the list as
''' "AllVch_" names in April-to-March order. It then stores the append and consolidate flags as the
''' strings "True"/"False", settles the save location and workbook name, and closes. Quarter and
''' select-all boxes tick or untick groups of month boxes, and the location radio buttons enable or
''' disable GroupBox5.
''' </summary>
Public Class Frm_VouchersMonthly
    Private Sub Frm_VouchersMonthly_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Because the list starts empty, closing through Cancel or the window's close box leaves
        ' no months selected for the caller.
        GlobalVariable1.Ary_Vch_MonthList.Clear()
    End Sub
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click

        Try
            ' The Then branch is empty, so only the Else path acts.
            If Chk_April.Checked = True Or Chk_May.Checked = True Or Chk_June.Checked = True Or Chk_July.Checked = True Or Chk_Aug.Checked = True Or Chk_Sep.Checked = True Or Chk_Oct.Checked = True Or Chk_Nov.Checked = True Or Chk_Dec.Checked = True Or Chk_Jan.Checked = True Or Chk_Feb.Checked = True Or Chk_Mar.Checked = True Then

            Else
                ' Returning here skips Me.Close, so the form stays open and the user can tick a
                ' month and press OK again. The shared fields are left unchanged.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Please select at least one month to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        ' Clearing here makes the list hold only the boxes ticked at this press, whatever it held
        ' before.
        GlobalVariable1.Ary_Vch_MonthList.Clear()
        Try
            ' The order of these checks sets the list order. Ticking January and May yields
            ' {"AllVch_May", "AllVch_January"}, running from April through March.
            If Chk_April.Checked Then
                GlobalVariable1.Ary_Vch_MonthList.Add("AllVch_April")
            End If
            If Chk_May.Checked Then
                GlobalVariable1.Ary_Vch_MonthList.Add("AllVch_May")
            End If
            If Chk_June.Checked Then
                GlobalVariable1.Ary_Vch_MonthList.Add("AllVch_June")
            End If
            If Chk_July.Checked Then
                GlobalVariable1.Ary_Vch_MonthList.Add("AllVch_July")
            End If
            If Chk_Aug.Checked Then
                GlobalVariable1.Ary_Vch_MonthList.Add("AllVch_August")
            End If
            If Chk_Sep.Checked Then
                GlobalVariable1.Ary_Vch_MonthList.Add("AllVch_September")
            End If
            If Chk_Oct.Checked Then
                GlobalVariable1.Ary_Vch_MonthList.Add("AllVch_October")
            End If
            If Chk_Nov.Checked Then
                GlobalVariable1.Ary_Vch_MonthList.Add("AllVch_November")
            End If
            If Chk_Dec.Checked Then
                GlobalVariable1.Ary_Vch_MonthList.Add("AllVch_December")
            End If
            If Chk_Jan.Checked Then
                GlobalVariable1.Ary_Vch_MonthList.Add("AllVch_January")
            End If
            If Chk_Feb.Checked Then
                GlobalVariable1.Ary_Vch_MonthList.Add("AllVch_February")
            End If
            If Chk_Mar.Checked Then
                GlobalVariable1.Ary_Vch_MonthList.Add("AllVch_March")
            End If

            ' Both flags are stored as text, so readers must compare against "True" or "False"
            ' rather than test a Boolean.
            If Chk_AppendFiles.Checked Then
                GlobalVariable1.Vch_AppendFilesStatus = "True"
            Else
                GlobalVariable1.Vch_AppendFilesStatus = "False"
            End If
            If Chk_Consolidate.Checked Then
                GlobalVariable1.Vch_ConsolidateStatus = "True"
            Else
                GlobalVariable1.Vch_ConsolidateStatus = "False"
            End If
            ' The status becomes "True" only when a folder is chosen; cancelling the folder dialog
            ' falls back to the default location.
            If Rb_UserLocation.Checked Then
                If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                    GlobalVariable1.Vch_WrkbkSaveLocationStatus = "True"
                    GlobalVariable1.Vch_WrkbkSaveLocation = FolderBrowserDialog1.SelectedPath
                Else
                    GlobalVariable1.Vch_WrkbkSaveLocationStatus = "False"
                    GlobalVariable1.Vch_WrkbkSaveLocation = ""
                End If
                ' The trimmed name is stored even when the folder dialog was cancelled, and it may
                ' be an empty string.
                GlobalVariable1.Vch_WrkbkName = Trim(Txt_WorkbookName.Text)
            ElseIf Rb_DefaultLocation.Checked Then
                ' Choosing the default location discards any typed workbook name. If neither radio
                ' button is checked, all three location fields keep their earlier values.
                GlobalVariable1.Vch_WrkbkSaveLocationStatus = "False"
                GlobalVariable1.Vch_WrkbkSaveLocation = ""
                GlobalVariable1.Vch_WrkbkName = ""
            End If

            ' Any exception above is caught with no action, so the form stays open and the shared
            ' fields may be only partly updated.
            Me.Close()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
        ' These host application settings are restored only on Cancel. The OK path leaves them as
        ' they are.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Q1 covers April to June, so the quarters follow a year that starts in April. The Click event
    ''' means only the user's click on this box drives it, and unticking it clears all three months
    ''' even if they were ticked one by one.
    ''' </summary>
    Private Sub Chk_SelectQ1_Click(sender As Object, e As EventArgs) Handles Chk_SelectQ1.Click
        If Chk_SelectQ1.Checked = True Then
            Chk_April.Checked = True
            Chk_May.Checked = True
            Chk_June.Checked = True
        Else
            Chk_April.Checked = False
            Chk_May.Checked = False
            Chk_June.Checked = False
        End If
    End Sub

    Private Sub Chk_SelectQ2_Click(sender As Object, e As EventArgs) Handles Chk_SelectQ2.Click
        If Chk_SelectQ2.Checked = True Then
            Chk_July.Checked = True
            Chk_Aug.Checked = True
            Chk_Sep.Checked = True
        Else
            Chk_July.Checked = False
            Chk_Aug.Checked = False
            Chk_Sep.Checked = False
        End If
    End Sub

    Private Sub Chk_SelectQ3_Click(sender As Object, e As EventArgs) Handles Chk_SelectQ3.Click
        If Chk_SelectQ3.Checked = True Then
            Chk_Oct.Checked = True
            Chk_Nov.Checked = True
            Chk_Dec.Checked = True
        Else
            Chk_Oct.Checked = False
            Chk_Nov.Checked = False
            Chk_Dec.Checked = False
        End If
    End Sub

    Private Sub Chk_SelectQ4_Click(sender As Object, e As EventArgs) Handles Chk_SelectQ4.Click
        If Chk_SelectQ4.Checked = True Then
            Chk_Jan.Checked = True
            Chk_Feb.Checked = True
            Chk_Mar.Checked = True
        Else
            Chk_Jan.Checked = False
            Chk_Feb.Checked = False
            Chk_Mar.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' This handler uses CheckedChanged, so a change made in code also cascades to the twelve
    ''' months. The quarter boxes are not updated to match.
    ''' </summary>
    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        If Chk_SelectAll.Checked = True Then
            Chk_April.Checked = True
            Chk_May.Checked = True
            Chk_June.Checked = True
            Chk_July.Checked = True
            Chk_Aug.Checked = True
            Chk_Sep.Checked = True
            Chk_Oct.Checked = True
            Chk_Nov.Checked = True
            Chk_Dec.Checked = True
            Chk_Jan.Checked = True
            Chk_Feb.Checked = True
            Chk_Mar.Checked = True
        Else
            Chk_April.Checked = False
            Chk_May.Checked = False
            Chk_June.Checked = False
            Chk_July.Checked = False
            Chk_Aug.Checked = False
            Chk_Sep.Checked = False
            Chk_Oct.Checked = False
            Chk_Nov.Checked = False
            Chk_Dec.Checked = False
            Chk_Jan.Checked = False
            Chk_Feb.Checked = False
            Chk_Mar.Checked = False

        End If
    End Sub

    ''' <summary>
    ''' This handler and the next one give the same result: GroupBox5 is usable only while the
    ''' user-chosen location is selected.
    ''' </summary>
    Private Sub Rb_UserLocation_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_UserLocation.CheckedChanged
        If Rb_UserLocation.Checked = True Then
            GroupBox5.Enabled = True
        Else
            GroupBox5.Enabled = False
        End If
    End Sub
    Private Sub Rb_DefaultLocation_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_DefaultLocation.CheckedChanged
        If Rb_DefaultLocation.Checked = True Then
            GroupBox5.Enabled = False
        Else
            GroupBox5.Enabled = True
        End If
    End Sub
End Class
