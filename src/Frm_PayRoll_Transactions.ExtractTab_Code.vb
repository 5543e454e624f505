Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_PayRoll_Transactions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Extract tab: the payroll vouchers of Ext_StrDate to Ext_EndDate, taken as the Input tab takes
    ''' them (its period, parent and primary-group options set from this tab's), then only the rows
    ''' of the pay heads checked in the group, ledger and containing lists are kept (none checked:
    ''' all). The sheet is left active for cmdOK, which collapses duplicate rows.
    ''' </summary>
    Private Sub ExtractTab_Code()
        If Ext_StrDate.Value.Date > Ext_EndDate.Value.Date Then
            MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dtp_StartDate.Value = Ext_StrDate.Value
        Dtp_EndDate.Value = Ext_EndDate.Value
        Rb_Custom.Checked = True
        Chk_Trans_Parent.Checked = Chk_Ext_Parent.Checked
        Chk_Trans_PriGrp.Checked = Chk_Ext_PriGrp.Checked
        InputTab_Code()

        Dim Chosen As New List(Of String)
        For Each Lst As CheckedListBox In {Chk_Grpledger, Chk_SelectLedger, Chk_Containing}
            For i As Integer = 0 To Lst.CheckedItems.Count - 1
                Chosen.Add(Lst.CheckedItems(i).ToString)
            Next
        Next
        If Chosen.Count = 0 Then Exit Sub
        Try
            Dim Sht = Globals.ThisAddIn.Application.ActiveSheet
            For r As Integer = Sht.UsedRange.Rows.Count To 2 Step -1
                If Chosen.Contains(CStr(If(Sht.Cells(r, 2).Value, ""))) = False Then Sht.Rows(r).Delete()
            Next
        Catch ex As Exception
        End Try
    End Sub

End Class
