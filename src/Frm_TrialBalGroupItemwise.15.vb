Partial Public Class Frm_TrialBalGroupItemwise
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Drops the period columns whose figures were not asked for, as Yearly does for its single
    ''' period: opening ("Op Dr/Cr_"), closing ("Cls Dr/Cr_") and transaction ("Trans Dr/Cr_")
    ''' columns of every period in the header row of the active sheet.
    ''' </summary>
    Private Sub DeleteUnselectedPeriodColumns()
        Dim ws As Object = Globals.ThisAddIn.Application.ActiveSheet
        For varCol As Integer = ws.UsedRange.Columns.Count To 1 Step -1
            Dim header As String = CStr(ws.Cells(1, varCol).Value & "")
            If (Chk_ShowOpBal.Checked = False And (header.StartsWith("Op Dr_") Or header.StartsWith("Op Cr_"))) Or
               (Chk_ShowClBal.Checked = False And (header.StartsWith("Cls Dr_") Or header.StartsWith("Cls Cr_"))) Or
               (Chk_ShowTrans.Checked = False And Chk_ShowNetTrans.Checked = False And (header.StartsWith("Trans Dr_") Or header.StartsWith("Trans Cr_"))) Then
                ws.Columns(varCol).Delete()
            End If
        Next
    End Sub

    Private Sub Columns2Delete4HalfYearly()
        DeleteUnselectedPeriodColumns()
    End Sub

    Private Sub Columns2Delete4Quaterly()
        DeleteUnselectedPeriodColumns()
    End Sub

    Private Sub Columns2Delete4Monthly()
        DeleteUnselectedPeriodColumns()
    End Sub
End Class
