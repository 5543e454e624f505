' Mirrors one master checkbox onto six section checkboxes: each change of the master copies its
' new state to all six.
Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    Friend WithEvents Chk_StatutoryInfo As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CompanyInfo As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CompanyFeatures As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_SecurityFeatures As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_SysInfo As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_LicInfo As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Master box whose CheckedChanged event is handled below.
    ''' </summary>
    Friend WithEvents Chk_GI_SelectAll As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Also runs when code sets the master's Checked; a section box already in the target state
    ''' raises no CheckedChanged of its own.
    ''' </summary>
    Private Sub Chk_GI_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_GI_SelectAll.CheckedChanged
        If (Chk_GI_SelectAll.Checked) Then
            Chk_CompanyInfo.Checked = True
            Chk_CompanyFeatures.Checked = True
            Chk_SecurityFeatures.Checked = True
            Chk_SysInfo.Checked = True
            Chk_LicInfo.Checked = True
            Chk_StatutoryInfo.Checked = True
        ElseIf Chk_GI_SelectAll.Checked = False Then
            Chk_CompanyInfo.Checked = False
            Chk_CompanyFeatures.Checked = False
            Chk_SecurityFeatures.Checked = False
            Chk_SysInfo.Checked = False
            Chk_LicInfo.Checked = False
            Chk_StatutoryInfo.Checked = False
        End If
    End Sub
End Class
