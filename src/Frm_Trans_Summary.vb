''' <summary>
''' Collects options for a transaction summary into shared DB_ variables. On load it clears the save
''' location and file name, fills the field list, and fills two identical summarize-on lists,
''' preselecting defaults. OK writes the chosen field and both summarize-on values, and also the
''' trimmed workbook name and folder, then closes. Cancel only closes, so the location and name stay
''' Nothing.
''' </summary>
Public Class Frm_Trans_Summary
    Private Sub Frm_Trans_Summary_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            ' Reset here so a dialog closed without OK leaves no values from an earlier run.
            DB_SaveLocation = Nothing
            DB_FileName = Nothing

            GlobalVariable1.Stylize(Me)

            Cbo_DB_SelectFld.Items.Clear()
            Cbo_DB_SummarizedOn.Items.Clear()
            Cbo_DB_SummarizedOnSec.Items.Clear()

            Cbo_DB_SelectFld.Items.Add("Particulars")
            Cbo_DB_SelectFld.Items.Add("VchType")
            ' Each optional field appears only when its flag holds exactly this text, so index 0
            ' is always Particulars.
            If TCAAT_Narration = "Narration" Then Cbo_DB_SelectFld.Items.Add("Narration")
            If TCAAT_PartyName = "PartyName" Then Cbo_DB_SelectFld.Items.Add("PartyLedgerName")
            If TCAAT_Parent = "TransParent" Then Cbo_DB_SelectFld.Items.Add("Parent")
            If TCAAT_PriGrp = "TransPriGrp" Then Cbo_DB_SelectFld.Items.Add("PrimaryGroup")
            If TCAAT_TransType = "TransType" Then Cbo_DB_SelectFld.Items.Add("Trans_Type")

            Cbo_DB_SummarizedOn.Items.Add("VchNo")
            Cbo_DB_SummarizedOn.Items.Add("Receipt")
            Cbo_DB_SummarizedOn.Items.Add("Payment")

            Cbo_DB_SummarizedOnSec.Items.Add("VchNo")
            Cbo_DB_SummarizedOnSec.Items.Add("Receipt")
            Cbo_DB_SummarizedOnSec.Items.Add("Payment")

            Cbo_DB_SelectFld.SelectedIndex = 0
            ' Defaults are Receipt (index 1) as primary and Payment (index 2) as secondary.
            Cbo_DB_SummarizedOn.SelectedIndex = 1
            Cbo_DB_SummarizedOnSec.SelectedIndex = 2
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Btn_Ok_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Ok.Click
        Try
            DB_FirstFld = Nothing
            DB_SecondFld = Nothing
            DB_FirstFld = Cbo_DB_SelectFld.SelectedItem.ToString
            ' For example, Receipt and Payment give "Receipt,Payment".
            DB_SecondFld = Cbo_DB_SummarizedOn.SelectedItem.ToString & "," & Cbo_DB_SummarizedOnSec.SelectedItem.ToString
            DB_FileName = Trim(Txt_WorkbookName.Text)
            DB_SaveLocation = Trim(Txt_ExistingLocation.Text)
        Catch ex As Exception
        End Try
        ' Any failure above is discarded and the form still closes, so fields reset to Nothing may
        ' stay Nothing.
        Me.Close()
    End Sub
    Private Sub Btn_Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub
    Private Sub Btn_SelectPath_Click(sender As System.Object, e As System.EventArgs) Handles Btn_SelectPath.Click
        Try
            ' Only an OK result replaces the location text.
            If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Txt_ExistingLocation.Text = FolderBrowserDialog1.SelectedPath
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
