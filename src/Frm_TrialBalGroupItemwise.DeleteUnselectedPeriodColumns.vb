Partial Public Class Frm_TrialBalGroupItemwise
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Drops the period columns whose figures were not asked for, as Yearly does for its single
    ''' period: opening ("Op Dr/Cr_"), closing ("Cls Dr/Cr_") and transaction ("Trans Dr/Cr_")
    ''' columns of every period in the header row of the active sheet. The breakups run
    ''' HormoniseColName before this, so the headers are compared without their spaces.
    ''' </summary>
    Private Sub DeleteUnselectedPeriodColumns()
        Dim ws As Object = Globals.ThisAddIn.Application.ActiveSheet
        For varCol As Integer = ws.UsedRange.Columns.Count To 1 Step -1
            Dim header As String = CStr(ws.Cells(1, varCol).Value & "").Replace(" ", "")
            If (Chk_ShowOpBal.Checked = False And (header.StartsWith("OpDr_") Or header.StartsWith("OpCr_"))) Or
               (Chk_ShowClBal.Checked = False And (header.StartsWith("ClsDr_") Or header.StartsWith("ClsCr_"))) Or
               (Chk_ShowTrans.Checked = False And Chk_ShowNetTrans.Checked = False And (header.StartsWith("TransDr_") Or header.StartsWith("TransCr_"))) Then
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
