' Handles ledger selection and the "containing" consolidation mode for Excel ledgers. Picking a
' name in the combo box checks and highlights the matching entry in the ledger checklist. The
' select-all box checks or clears every entry. Whenever exactly one or no ledger ends up checked,
' the ledgerwise option is turned off. Choosing the containing mode shows its panel, resets its
' inputs and deletes blank rows from the active sheet before EndPrb runs.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.ApplicationServices


Partial Public Class Frm_ConsolidateLedgers
    Inherits System.Windows.Forms.Form

    Private Sub Cbo_LedgerName_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Cbo_LedgerName.KeyDown
        Cbo_LedgerName.DroppedDown = False
    End Sub
    Private Sub Cbo_LedgerName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LedgerName.SelectedIndexChanged
        Try

            ' If nothing is selected, ToString throws and the empty Catch swallows it, so no entry
            ' changes.
            Dim Str As String = Cbo_LedgerName.SelectedItem.ToString
            For l As Integer = 0 To Chk_SelectLedger.Items.Count - 1
                Dim li As String = Chk_SelectLedger.Items(l).ToString
                ' The match is exact and case-sensitive, and every equal entry, duplicates
                ' included, is checked and selected.
                If Str = li Then
                    Chk_SelectLedger.SetItemCheckState(l, System.Windows.Forms.CheckState.Checked)
                    Chk_SelectLedger.SetSelected(l, True)
                End If
            Next

        Catch ex As Exception

        End Try
    End Sub
    Private Sub Chk_SelectLedger_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_SelectLedger.SelectedIndexChanged
        ' A count of more than one leaves Chk_Ledgerwise as it is.
        If Chk_SelectLedger.CheckedItems.Count > 1 Then
        ElseIf Chk_SelectLedger.CheckedItems.Count = 1 Then
            Chk_Ledgerwise.Checked = False
        End If
    End Sub
#Region "Check All"
    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        If Chk_SelectAll.Checked = True Then
            SelectAll(Chk_SelectLedger)

            If Chk_SelectLedger.CheckedItems.Count > 1 Then
            ElseIf Chk_SelectLedger.CheckedItems.Count = 1 Then
                Chk_Ledgerwise.Checked = False
            End If
        Else
            UnSelectAll(Chk_SelectLedger)

            ' The list has just been cleared, so normally the zero branch runs.
            If Chk_SelectLedger.CheckedItems.Count > 1 Then
            ElseIf Chk_SelectLedger.CheckedItems.Count = 1 Then
                Chk_Ledgerwise.Checked = False
            ElseIf Chk_SelectLedger.CheckedItems.Count = 0 Then
                Chk_Ledgerwise.Checked = False
            End If
        End If
    End Sub
#End Region

#Region "Consolidate by contains"
    ''' <summary>
    ''' This is wired to Click rather than CheckedChanged, so programmatic changes to the radio
    ''' button do not reset the panel.
    ''' </summary>
    Private Sub Rb_Containing_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Containing.Click
        If Rb_Containing.Checked = True Then
            Grp_Containing.Visible = True
            Txt_Containing.Text = ""
            Chk_Containing.Items.Clear()

            Grp_Grouped.Visible = False
            Grp_Equal.Visible = False

            EmpRow()
        End If
    End Sub
    Private Sub EmpRow()
        Try
            Dim iRow As Long
            ' The last used row is the first used row plus the row count minus one; a used range
            ' starting at row 3 with 10 rows gives 12.
            iRow = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1

            ' The loop runs bottom-up so that deleting a row does not shift rows still to be
            ' checked.
            For i As Long = iRow To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(i)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(i).entirerow.delete
                End If
            Next

            EndPrb()
        Catch ex As Exception
            ' EndPrb also runs when deletion fails, so it is reached on both paths.
            EndPrb()

        End Try
    End Sub
#End Region
    Private Sub Btn_LoadLedger_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_LoadLedger.Click
        Try

            LoadContainsLedger()
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)

        End Try


    End Sub
End Class
