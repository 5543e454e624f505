' Each Btn_QuickTip click creates a new Frm_TCAAT_TipOftheDay and shows it modally, blocking this
' form until it closes.
Partial Public Class Frm_Assurance_MasterInfo
    Inherits Form

#Region "Tip Of The Day"
    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim MyTipForm As New Frm_TCAAT_TipOftheDay
        MyTipForm.ShowDialog()

    End Sub

#End Region

End Class
