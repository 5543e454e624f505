' Keeps Chk_Ledgerwise in step with the checked lists: more than one checked item in
' Chk_Containing, Chk_Grpledger or Chk_SelectLedger ticks it, and exactly one clears it. Each list
' is judged alone, so the last handler to run sets the box.
Imports System.Data.OleDb
Imports System.Drawing.Printing

Partial Public Class Frm_LedgerVoucherNew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Ticking the box runs SelectAll on Chk_Containing and clearing it runs UnSelectAll, then the
    ''' checked count is read again to set Chk_Ledgerwise.
    ''' </summary>
    Private Sub Chk_Con_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Con_SelectAll.CheckedChanged
        If Chk_Con_SelectAll.Checked = True Then
            SelectAll(Chk_Containing)
            If Chk_Containing.CheckedItems.Count > 1 Then
                Chk_Ledgerwise.Checked = True
            ElseIf Chk_Containing.CheckedItems.Count = 1 Then
                Chk_Ledgerwise.Checked = False
            End If
        Else
            UnSelectAll(Chk_Containing)

            If Chk_Containing.CheckedItems.Count > 1 Then
                Chk_Ledgerwise.Checked = True
            ElseIf Chk_Containing.CheckedItems.Count = 1 Then
                Chk_Ledgerwise.Checked = False
            ElseIf Chk_Containing.CheckedItems.Count = 0 Then
                Chk_Ledgerwise.Checked = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses whatever CheckedItems holds when the selection changes; for example, two checked groups
    ''' tick Chk_Ledgerwise.
    ''' </summary>
    Private Sub Chk_Grpledger_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Chk_Grpledger.SelectedIndexChanged
        If Chk_Grpledger.CheckedItems.Count > 1 Then
            Chk_Ledgerwise.Checked = True
        ElseIf Chk_Grpledger.CheckedItems.Count = 1 Then
            Chk_Ledgerwise.Checked = False
        End If
    End Sub

    Private Sub Chk_SelectLedger_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Chk_SelectLedger.SelectedIndexChanged
        If Chk_SelectLedger.CheckedItems.Count > 1 Then
            Chk_Ledgerwise.Checked = True
        ElseIf Chk_SelectLedger.CheckedItems.Count = 1 Then
            Chk_Ledgerwise.Checked = False
        End If
    End Sub

    Private Sub Chk_Containing_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Chk_Containing.SelectedIndexChanged
        If Chk_Containing.CheckedItems.Count > 1 Then
            Chk_Ledgerwise.Checked = True
        ElseIf Chk_Containing.CheckedItems.Count = 1 Then
            Chk_Ledgerwise.Checked = False
        End If
    End Sub
End Class
