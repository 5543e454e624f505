''' <summary>
''' Dialog that writes the user's radio-button choices into the shared settings
''' TCAAT_TL4SelectConditions and TCAAT_TL4Combine2InSingle when OK is clicked, then closes; Cancel
''' closes without writing.
''' </summary>
Public Class Frm_SparkLines4TCAAT



    Private Sub Frm_SparkLines4TCAAT_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub btn_ok_Click(sender As Object, e As EventArgs) Handles btn_ok.Click
        ' With none of these three options checked, TCAAT_TL4SelectConditions keeps its previous
        ' value.
        If Rb_DebitFirstCreditSecond.Checked = True Then
            TCAAT_TL4SelectConditions = "DebitFirstFollowedByCredit"
        ElseIf Rb_DebitCreditBalances_Separate.Checked = True Then
            TCAAT_TL4SelectConditions = "DebitAndCreditSeperateSheet"
        ElseIf Rb_CombineDrCrInSingleColumn.Checked = True Then
            TCAAT_TL4SelectConditions = "DebitAndCreditInSingleColumn"
        End If

        ' The sign choice is recorded whatever layout was picked; with neither checked, the prior
        ' value stays.
        If Rb_DrCr_DebitMinusCredit.Checked = True Then
            TCAAT_TL4Combine2InSingle = "DrMinusCr"
        ElseIf Rb_DrCr_CreditMinusDebit.Checked = True Then
            TCAAT_TL4Combine2InSingle = "CrMinusDr"
        End If

        Me.Close()
    End Sub

    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        ' Both shared settings are left unchanged.
        Me.Close()
    End Sub
End Class
