''' <summary>
''' Lets the user choose which columns of the GST related ledgers report are kept. The choice is
''' left in SelectedFieldsToDisplay, which Frm_GSTRelatedLedgers reads after this dialog closes.
''' </summary>
Public Class Frm_GST_Related_Ledgers
    ' Set by the caller while the dialog is shown to pick the fields to display.
    Public DisplayFields As Boolean = False

    Private Sub Frm_GST_Related_Ledgers_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Chk_DisplayFlds.Items.Clear()
        For Each fld As String In {"Ledger Name", "Parent", "Primary Group", "Address", "State", "Country", "Business Style", "Is GST Applicable", "GST Applicable", "GST Registration Type", "GST Type", "Party GSTIN", "GST Duty Head", "GST Type of Supply", "GST Nature of Supply", "GST Appropriate To", "Opening Balance", "Closing Balance"}
            Chk_DisplayFlds.Items.Add(fld, GlobalVariable1.SelectedFieldsToDisplay.Contains(fld))
        Next
    End Sub

    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        For i As Integer = 0 To Chk_DisplayFlds.Items.Count - 1
            Chk_DisplayFlds.SetItemChecked(i, Chk_SelectAll.Checked)
        Next
    End Sub

    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        If Chk_DisplayFlds.CheckedItems.Count = 0 Then
            MessageBox.Show("Please select the fields to display.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        GlobalVariable1.SelectedFieldsToDisplay.Clear()
        For Each fld As Object In Chk_DisplayFlds.CheckedItems
            GlobalVariable1.SelectedFieldsToDisplay.Add(fld.ToString)
        Next
        Me.Close()
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub
End Class
