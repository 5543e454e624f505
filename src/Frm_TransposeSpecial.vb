''' <summary>
''' Collects the settings for a rows-to-columns transpose: a base column, the numeric columns to
''' transpose, a base column for those numeric columns, the criteria columns and an optional
''' group-by column. On load, each list is filled from gCFOrderFields and filtered by gCFAllFields,
''' gCFStr or gCFNum, so items keep the order of gCFOrderFields. OK validates the choices, then
''' writes them into the shared TransposeRows2Columns_ globals before calling TransposeRows2Columns,
''' so those globals must be filled before that call. Cancel just closes the form and switches host
''' alerts and screen updating back on.
''' </summary>
Public Class Frm_TransposeSpecial

    Private Sub Frm_TransposeSpecial_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Cbo_SelectColumn4RowWise.Items.Clear()
            Chlb_SelectColumns2Compare.Items.Clear()

            ' The placeholder sits at index 0, and Btn_OK_Click treats it as no selection by
            ' comparing its text, so both strings must match exactly.
            Cbo_SelectColumn4RowWise.Items.Add("--Please select base column--")
            For i As Integer = 0 To gCFOrderFields.Count - 1
                ' The same gCFAllFields filter feeds both controls, so the base-column combo and
                ' the criteria checklist offer the same fields.
                If gCFAllFields.Contains(gCFOrderFields(i).ToString) Then
                    Cbo_SelectColumn4RowWise.Items.Add(gCFOrderFields(i))
                    Chlb_SelectColumns2Compare.Items.Add(gCFOrderFields(i))
                End If
            Next
            Cbo_SelectColumn4RowWise.SelectedIndex = 0
        Catch ex As Exception

        End Try

        Try
            Cbo_GroupBy.Items.Clear()
            Cbo_GroupBy.Items.Add("--Please Select Group By Column--")
            For a As Integer = 0 To gCFOrderFields.Count - 1
                ' Only fields found in gCFStr can be chosen for grouping.
                If gCFStr.Contains(gCFOrderFields(a).ToString) Then
                    Cbo_GroupBy.Items.Add(gCFOrderFields(a))
                End If
            Next
            Cbo_GroupBy.SelectedIndex = 0
        Catch ex As Exception

        End Try

        Try
            Chlb_SelectNumericFlds.Items.Clear()
            Cbo_BaseColumnToTranspose.Items.Clear()

            Cbo_BaseColumnToTranspose.Items.Add("--Please select base column to transpose--")
            For i As Integer = 0 To gCFOrderFields.Count - 1
                ' Fields in gCFNum go into both the numeric checklist and the combo for the base
                ' column to transpose.
                If gCFNum.Contains(gCFOrderFields(i).ToString) Then
                    Chlb_SelectNumericFlds.Items.Add(gCFOrderFields(i))
                    Cbo_BaseColumnToTranspose.Items.Add(gCFOrderFields(i))
                End If
            Next

            Cbo_BaseColumnToTranspose.SelectedIndex = 0
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Checking the box ticks every criteria column, and unchecking it clears them all.
    ''' </summary>
    Private Sub Chk_SelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_SelectAll.CheckedChanged
        If Chk_SelectAll.Checked Then
            SelectAll(Chlb_SelectColumns2Compare)
        Else
            UnSelectAll(Chlb_SelectColumns2Compare)
        End If
    End Sub

    Private Sub Chk_SelectAll4NumericFld_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_SelectAll4NumericFld.CheckedChanged
        If Chk_SelectAll4NumericFld.Checked Then
            SelectAll(Chlb_SelectNumericFlds)
        Else
            UnSelectAll(Chlb_SelectNumericFlds)
        End If
    End Sub

    ''' <summary>
    ''' The combo is enabled only while grouping is ticked, and Btn_OK_Click reads it only in that
    ''' case.
    ''' </summary>
    Private Sub Chk_GroupBy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_GroupBy.CheckedChanged
        If Chk_GroupBy.Checked Then
            Cbo_GroupBy.Enabled = True
        ElseIf Chk_GroupBy.Checked = False Then
            Cbo_GroupBy.Enabled = False
        End If
    End Sub

    Private Sub Btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_OK.Click
        ' The globals are cleared before validation, so if the user is sent back to fix a choice,
        ' no values from an earlier run are left in them.
        TransposeRows2Columns_BaseColumn = Nothing
        TransposeRows2Columns_AryNumericColumnToTranspose.Clear()
        TransposeRows2Columns_BaseCol4NumericColumns = Nothing
        TransposeRows2Columns_Ary_CriteriaToTranspose.Clear()
        TransposeRows2Columns_GroupBy = Nothing

        Try
            If Cbo_SelectColumn4RowWise.SelectedItem.ToString = "--Please select base column--" Then
                MessageBox.Show("Please select base column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        Try
            If Chlb_SelectNumericFlds.CheckedItems.Count = 0 Then
                MessageBox.Show("Please select atleast one column from columns to transpose option.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        Try
            If Cbo_BaseColumnToTranspose.SelectedItem.ToString = "--Please select base column to transpose--" Then
                MessageBox.Show("Please select base column to transpose.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        Try
            If Chlb_SelectColumns2Compare.CheckedItems.Count = 0 Then
                MessageBox.Show("Please select atleast one column from column(s) with criteria to transpose option.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        ' The group-by placeholder is checked only when grouping is ticked, so an unticked box
        ' with the placeholder showing still passes.
        Try
            If Chk_GroupBy.Checked = True Then
                If Cbo_GroupBy.SelectedItem.ToString = "--Please Select Group By Column--" Then
                    MessageBox.Show("Please select group by column to perform this function.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If
        Catch ex As Exception

        End Try

        Try
            Dim i As Integer
            Dim s As String
            Dim k As Integer
            Dim d As String

            TransposeRows2Columns_BaseColumn = Cbo_SelectColumn4RowWise.SelectedItem.ToString

            ' CheckedItems is returned in list order, not in the order the boxes were ticked. For
            ' example, ticking C and then A still stores A before C if A comes first in
            ' gCFOrderFields.
            For i = 0 To Chlb_SelectNumericFlds.CheckedItems.Count - 1
                s = Chlb_SelectNumericFlds.CheckedItems.Item(i).ToString
                TransposeRows2Columns_AryNumericColumnToTranspose.Add(s)
            Next

            TransposeRows2Columns_BaseCol4NumericColumns = Cbo_BaseColumnToTranspose.SelectedItem.ToString

            For k = 0 To Chlb_SelectColumns2Compare.CheckedItems.Count - 1
                d = Chlb_SelectColumns2Compare.CheckedItems.Item(k).ToString
                TransposeRows2Columns_Ary_CriteriaToTranspose.Add(d)
            Next


            ' When grouping is unticked, TransposeRows2Columns_GroupBy stays Nothing, as set at
            ' the start of this handler.
            If Chk_GroupBy.Checked = True Then
                TransposeRows2Columns_GroupBy = Cbo_GroupBy.SelectedItem.ToString
            End If

        Catch ex As Exception

        End Try

        ' Runs only after every validation has passed and all the globals have been filled.
        TransposeRows2Columns()
        Me.Close()

    End Sub

    Private Sub Btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Cancel.Click
        Me.Close()

        ' Only the Cancel path turns alerts and screen updating back on in this form. The OK path
        ' does not set them here.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub


End Class
