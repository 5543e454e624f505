' Deletes blank rows from the active Excel worksheet and saves its workbook, and responds to the
' form's sparkline checkboxes. Each checkbox handler applies the same rule when its box becomes
' checked: it enables the sparkline group and selects the line style. Unchecking a box leaves both
' as they are, and nothing here disables the group again.
Imports System.Data.SqlClient
Imports PRISAREX_PF.T_CAAT.PRISAREX_PF
Imports PRISAREX_GRD.T_CAAT.PRISAREX_GRD

Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    Friend WithEvents Chk_NettRevSparkline As System.Windows.Forms.CheckBox

#Region "Update Smart Table"

    Private Sub EmptyRows()
        Try

            'Find the last rows of the Worksheet
            Dim MaxRow, i As Long

            MaxRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

            ' Walks upward because deleting a row moves the rows below it up. Going downward with
            ' rows 3 and 4 both blank, deleting row 3 would move row 4 into slot 3, and the next
            ' check at row 4 would miss it.
            For i = MaxRow To 1 Step -1

                ' CountA counts non-empty cells, so zero means the whole row is blank.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Rows(i)) = 0 Then

                    Globals.ThisAddIn.Application.ActiveSheet.Rows(i).EntireRow.Delete

                End If
            Next

            ' Alerts are turned off so Excel shows no prompt during the save. They are not turned
            ' back on here.
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Globals.ThisAddIn.Application.ActiveWorkbook.Save()

        Catch ex As Exception
            ' Errors are rethrown unchanged for the caller to handle.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Checking this box enables the sparkline options and sets the style to line.
    ''' </summary>
    Private Sub Chk_PercAllSparkline_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_PercAllSparkline.CheckedChanged
        If Chk_PercAllSparkline.Checked = True Then

            Grp_Sparkline.Enabled = True
            Chk_SL_Line.Checked = True

        End If
    End Sub

    Private Sub Chk_PercExpSparkline_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_PercExpSparkline.CheckedChanged
        If Chk_PercExpSparkline.Checked = True Then

            Grp_Sparkline.Enabled = True
            Chk_SL_Line.Checked = True

        End If
    End Sub

    Private Sub Chk_PercRevSparkline_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_PercRevSparkline.CheckedChanged
        If Chk_PercRevSparkline.Checked = True Then

            Grp_Sparkline.Enabled = True
            Chk_SL_Line.Checked = True

        End If
    End Sub

    Private Sub Chk_NettAllSparkline_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_NettAllSparkline.CheckedChanged
        If Chk_NettAllSparkline.Checked = True Then

            Grp_Sparkline.Enabled = True
            Chk_SL_Line.Checked = True

        End If
    End Sub

    Private Sub Chk_NettExpSparkline_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_NettExpSparkline.CheckedChanged
        If Chk_NettExpSparkline.Checked = True Then

            Grp_Sparkline.Enabled = True
            Chk_SL_Line.Checked = True

        End If
    End Sub

    Private Sub Chk_NettRevSparkline_CheckedChanged(sender As Object, e As EventArgs)
        If Chk_NettRevSparkline.Checked = True Then

            Grp_Sparkline.Enabled = True
            Chk_SL_Line.Checked = True

        End If
    End Sub

    ''' <summary>
    ''' The inventory quantity and value boxes apply the same sparkline settings as the percentage
    ''' and net boxes.
    ''' </summary>
    Private Sub Chk_Inv_CBQty_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Inv_CBQty.CheckedChanged
        If Chk_Inv_CBQty.Checked = True Then

            Grp_Sparkline.Enabled = True
            Chk_SL_Line.Checked = True

        End If
    End Sub

    Private Sub Chk_Inv_CBValue_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Inv_CBValue.CheckedChanged
        If Chk_Inv_CBValue.Checked = True Then

            Grp_Sparkline.Enabled = True
            Chk_SL_Line.Checked = True

        End If
    End Sub

#End Region

End Class
