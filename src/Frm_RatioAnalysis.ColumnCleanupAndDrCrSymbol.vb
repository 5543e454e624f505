' Removes empty or header-only columns from the active Excel sheet, keeps only digits and a few
' symbols from text, and responds to two form controls. Both column routines scan from the last
' used column leftward and silently swallow any error. The checkbox handler toggles an options
' group and sets whether trendlines are available from the selected breakup period.
Partial Public Class Frm_RatioAnalysis
    Inherits System.Windows.Forms.Form

    Private Sub TL_DeleteColumn()

        Try
            ' Last used column index, e.g. a used range starting at column 3 and spanning 4
            ' columns gives 3 + 4 - 1 = 6.
            Dim Columns As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count - 1
            ' Stepping right to left keeps deletions from shifting columns not yet checked.
            For i As Long = Columns To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(i)) = 0 Then

                    Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete()

                End If
            Next

        Catch ex As Exception

        End Try
    End Sub
    Private Sub TL_BlankColumn()

        Try
            Dim Columns As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count - 1

            For i As Long = Columns To 1 Step -1
                ' One non-empty cell whose row 1 value is set means the column holds only a
                ' header.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(i)) = 1 Then
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, i).value IsNot Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete()
                    End If

                End If
            Next

        Catch ex As Exception

        End Try
    End Sub

    Private Function REMOVENUMERIC_Retain(text As String) As String
        Dim strF As String = Nothing
        ' Only these characters survive, e.g. "Rs 12.5%" becomes "12.5%"; text with no match
        ' returns Nothing.
        Dim C As String = "1234567890.%:"
        For i As Integer = 1 To Len(text)
            If InStr(C, LCase(Mid(text, i, 1))) <> 0 Then
                strF = strF & Mid(text, i, 1)
            End If
        Next
        Return strF
    End Function
    Private Sub Chk_DrCr_Opt_Symbol_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_DrCr_Opt_Symbol.CheckedChanged
        If Chk_DrCr_Opt_Symbol.Checked = True Then
            GroupBox6.Enabled = True


            Try
                ' A missing selection throws here and is caught, leaving Chk_Trendlines unchanged.
                If Cbo_Breakup.SelectedItem.ToString = "Half Yearly" Then
                    Chk_Trendlines.Enabled = True
                ElseIf Cbo_Breakup.SelectedItem.ToString = "Quarterly" Then
                    Chk_Trendlines.Enabled = True
                ElseIf Cbo_Breakup.SelectedItem.ToString = "Monthly" Then
                    Chk_Trendlines.Enabled = True
                ElseIf Cbo_Breakup.SelectedItem.ToString = "Yearly" Then
                    Chk_Trendlines.Enabled = False
                End If
            Catch ex As Exception
            End Try
        ElseIf Chk_DrCr_Opt_Symbol.Checked = False Then
            GroupBox6.Enabled = False
        End If
    End Sub
    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim f As New Frm_TCAAT_TipOftheDay
        f.ShowDialog()
        ' A form shown with ShowDialog is not disposed on close, so it is disposed here.
        f.Dispose()
    End Sub
End Class
