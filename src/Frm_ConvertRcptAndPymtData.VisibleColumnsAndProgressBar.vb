' Hides sales-grid columns that hold no data, unless their detail checkbox asks for them, and
' animates a progress bar with a centred percentage label. Each Timer1 tick advances the bar by
' one, repaints it, then draws the percentage over it through UpdatePBar. The timer switches
' itself off once the bar reaches its maximum.
Partial Public Class Frm_ConvertRcptAndPymtData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows only columns with at least one non-blank cell, then re-shows empty cost-centre
    ''' or bill-wise columns when their checkbox is ticked.
    ''' </summary>
    Protected Sub MakeColumnsVisibleBasedOnCountOfValues()
        Dim i As Integer
        Try

            ' Each column is decided separately, by counting the rows whose cell in that column
            ' has non-blank text.
            For i = 0 To dgv_SalesData.Columns.Count - 1
                Dim k As Integer = 0

                ' If counting fails, k stays 0, so the column is treated as empty and hidden.
                Try
                    ' Each cell value is converted to its text form, so numeric, date and boolean
                    ' values count as data.
                    k = dgv_SalesData.Rows.Cast(Of DataGridViewRow).Count(
                        Function(r) r IsNot Nothing AndAlso Not r.Cells(i).Value Is Nothing AndAlso Not String.IsNullOrWhiteSpace(Convert.ToString(r.Cells(i).Value))
                    )
                Catch ex As Exception

                End Try
                If k > 0 Then
                    dgv_SalesData.Columns(i).Visible = True
                Else
                    dgv_SalesData.Columns(i).Visible = False
                    ' The ticked checkboxes re-show only their own named columns, and only when
                    ' those columns are empty.
                    If chk_CostCentreDetails.Checked = True Then
                        If dgv_SalesData.Columns(i).Name = "CostCentre" Or dgv_SalesData.Columns(i).Name = "CostCentre" Or dgv_SalesData.Columns(i).Name = "CCDebit" Or dgv_SalesData.Columns(i).Name = "CCCredit" Then
                            dgv_SalesData.Columns(i).Visible = True
                        End If
                    End If
                    If chk_BillWiseDetails.Checked = True Then
                        If dgv_SalesData.Columns(i).Name = "BillType" Or dgv_SalesData.Columns(i).Name = "BillRefName" Or dgv_SalesData.Columns(i).Name = "BWDebit" Or dgv_SalesData.Columns(i).Name = "BWCredit" Or dgv_SalesData.Columns(i).Name = "BillCreditPeriod" Then
                            dgv_SalesData.Columns(i).Visible = True
                        End If
                    End If
                End If
            Next

        Catch ex As Exception

        End Try

    End Sub
    Private Sub UpdatePBar()
        ' For example, a value of 37 with a maximum of 150 gives 24.67, which CInt turns into 25.
        Dim perc As Integer = CInt((ProgressBar1.Value / ProgressBar1.Maximum) * 100)
        Dim perc_str As String = perc.ToString() & "%"
        Dim grafik As Graphics = ProgressBar1.CreateGraphics()
        Dim grafik_boyut As SizeF

        grafik_boyut = grafik.MeasureString(perc_str, ProgressBar1.Font, ProgressBar1.Width)

        ' For example, a bar 200 wide with text 30 wide gives x = 85.
        Dim gx As Single = (ProgressBar1.Width / 2) - (grafik_boyut.Width / 2)
        Dim gy As Single = (ProgressBar1.Height / 2) - (grafik_boyut.Height / 2)

        grafik.DrawString(perc_str, ProgressBar1.Font, Brushes.Black, gx, gy)
        grafik.Dispose()
    End Sub
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ProgressBar1.Increment(1)
        ' Refresh repaints the bar first, which clears the earlier text so the new percentage is
        ' not drawn on top of the old one.
        ProgressBar1.Refresh()
        UpdatePBar()
        If ProgressBar1.Value = ProgressBar1.Maximum Then
            Timer1.Enabled = False
        End If
    End Sub

End Class
