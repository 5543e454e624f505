''' <summary>
''' Lets the user pick months of a year that runs from April to March, and records the choice as
''' month names in Ary_SelectedMonthList. Load empties the list, so closing by Cancel or the window
''' leaves it empty. OK checks that at least one month box is ticked, rebuilds the list in
''' April-to-March order and closes. The quarter and Select All boxes only set or clear their month
''' boxes, and OK reads the month boxes alone.
''' </summary>
Public Class Frm_AllVchMonthly

    Private Sub Frm_AllVchMonthly_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Clearing here keeps a selection from an earlier opening of the form out of this one.
        Ary_SelectedMonthList.Clear()
    End Sub


    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            ' Only the twelve month boxes are tested, so a ticked quarter or Select All box counts
            ' only through the month boxes it ticked.
            If Chk_April.Checked = True Or Chk_May.Checked = True Or Chk_June.Checked = True Or Chk_July.Checked = True _
                Or Chk_Aug.Checked = True Or Chk_Sep.Checked = True Or Chk_Oct.Checked = True Or Chk_Nov.Checked = True _
                Or Chk_Dec.Checked = True Or Chk_Jan.Checked = True Or Chk_Feb.Checked = True Or Chk_Mar.Checked = True Then

            Else
                ' With no month ticked, the progress bar is ended before the message and the
                ' handler returns. The list stays as Load left it and the form stays open.
                EndProgressBar()
                MessageBox.Show("Please select at least one month to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        ' The list is rebuilt from scratch so that clicking OK again cannot add duplicate names.
        Ary_SelectedMonthList.Clear()
        Try
            ' Entries follow April-to-March order whatever order the boxes were ticked in. For
            ' example, ticking Q2 and then October gives AllVch_July, AllVch_August,
            ' AllVch_September, AllVch_October.
            If Chk_April.Checked = True Then Ary_SelectedMonthList.Add("AllVch_April")
            If Chk_May.Checked = True Then Ary_SelectedMonthList.Add("AllVch_May")
            If Chk_June.Checked = True Then Ary_SelectedMonthList.Add("AllVch_June")

            If Chk_July.Checked = True Then Ary_SelectedMonthList.Add("AllVch_July")
            ' Short box names map to full month names in the entry, so the Aug box gives
            ' AllVch_August.
            If Chk_Aug.Checked = True Then Ary_SelectedMonthList.Add("AllVch_August")
            If Chk_Sep.Checked = True Then Ary_SelectedMonthList.Add("AllVch_September")

            If Chk_Oct.Checked = True Then Ary_SelectedMonthList.Add("AllVch_October")
            If Chk_Nov.Checked = True Then Ary_SelectedMonthList.Add("AllVch_November")
            If Chk_Dec.Checked = True Then Ary_SelectedMonthList.Add("AllVch_December")

            If Chk_Jan.Checked = True Then Ary_SelectedMonthList.Add("AllVch_January")
            If Chk_Feb.Checked = True Then Ary_SelectedMonthList.Add("AllVch_February")
            If Chk_Mar.Checked = True Then Ary_SelectedMonthList.Add("AllVch_March")

            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' The list is left as Load cleared it, so no months are reported after Cancel.
        Me.Close()
    End Sub

    Private Sub Chk_SelectQ1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_SelectQ1.CheckedChanged
        ' Unticking a quarter clears all three of its months, including any that were ticked one
        ' by one before.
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

    Private Sub Chk_SelectQ2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_SelectQ2.CheckedChanged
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

    Private Sub Chk_SelectQ3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_SelectQ3.CheckedChanged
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

    Private Sub Chk_SelectQ4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_SelectQ4.CheckedChanged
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
    ''' Select All sets or clears all twelve months directly and leaves the four quarter boxes
    ''' unchanged, so those boxes may no longer match the months.
    ''' </summary>
    Private Sub Chk_SelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_SelectAll.CheckedChanged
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
End Class
