Partial Public Class Frm_LedgerScrutiny_2
    Inherits System.Windows.Forms.Form

#Region "Private"

#End Region

#Region "Form Events"
    Private Sub Frm_LedgerScrutiny_2_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        QuickTip = "Ledger Scrutiny 2" ' To display Tip of the Form

        'Quick_2.0.11.19
        ' To fetch the active FY dates after The restore of the company
        'Quick_2.0.11.19 Ends
        GettingActiveFinYearStart()
        GettingActiveFinYearEnd()
    End Sub

#End Region

#Region "Radio Buttons Events"

    ''' <summary>
    ''' This only hides the custom options; the year dates loaded earlier are left as they are.
    ''' </summary>
    Private Sub Rb_TallyGateway_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Rb_TallyGateway.CheckedChanged
        If Rb_TallyGateway.Checked = True Then
            Grp_Custom_Ext.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' CheckedChanged also fires on the radio button losing the check, so this test keeps the date
    ''' reload and the showing of the options to the moment Custom becomes selected.
    ''' </summary>
    Private Sub Rb_Custom_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Rb_Custom.CheckedChanged
        If Rb_Custom.Checked = True Then
            'Quick_2.0.11.19
            ' To fetch the active FY dates after The restore of the company
            'Quick_2.0.11.19 Ends
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
            Grp_Custom_Ext.Visible = True
        End If
    End Sub

#End Region

End Class
