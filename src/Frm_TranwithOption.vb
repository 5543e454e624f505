' Lets the user run one of two jobs, chosen by the selected tab, from a form in the host
' application. On load it sets the quick-tip key from the product selection state and looks up the
' active financial year bounds. On OK it suspends host alerts and screen updating and checks the
' dates before running the Input job, or runs the XML2XLS job. It then ends the progress bar,
' closes the form and restores both host settings.
Partial Public Class Frm_TranwithOption
    Inherits Form

    Dim StartDate1 As String = Nothing
    Dim EndDate1 As String = Nothing
    Friend WithEvents TabControl1 As CustomTabControl
    Friend WithEvents Input As TabPage
    Friend WithEvents Rb_Custom As RadioButton
    Friend WithEvents Btn_QuickTip As Button
    Friend WithEvents Chk_ClosingBalanceGreaterZero As CheckBox
    Friend WithEvents XML2XLS As TabPage
    Friend WithEvents GroupBox11 As GroupBox
    Friend WithEvents Rb_ExportXMLToExcel As RadioButton
    Friend WithEvents Rb_ExportInXML As RadioButton
    Friend WithEvents Grp_ExportInXML As GroupBox
    Friend WithEvents Grp_XML_Period As GroupBox
    Friend WithEvents Input_StrDate_XML As DateTimePicker
    Friend WithEvents Label32 As Label
    Friend WithEvents Input_EndDate_XML As DateTimePicker
    Friend WithEvents Label33 As Label
    Friend WithEvents GroupBox12 As GroupBox
    Friend WithEvents Txt_ExistingLocation As TextBox
    Friend WithEvents Txt_TempName As TextBox
    Friend WithEvents Btn_SelectPath As Button
    Friend WithEvents Label30 As Label
    Friend WithEvents Grp_ExportXMLToExcel As GroupBox
    Friend WithEvents btnBrowsXML As Button
    Friend WithEvents tbxml As TextBox
    Friend WithEvents Label31 As Label
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents Chk_OBGreaterthenZero As CheckBox
    Friend WithEvents Chk_TransGreaterThenZero As CheckBox

    Private Sub Frm_TranwithOption_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The quick-tip key depends on the product selection state, so the help shown matches the
        ' mode in use.
        If TCAAT_Pro_SelectState = True Then
            QuickTip = "Ledgers&Groups"

        Else
            QuickTip = "Ledgers with Groups"
        End If

        ' Each lookup has its own Try, so a failure in the start lookup doesn't stop the end
        ' lookup; errors are swallowed and the form still loads.
        Try
            GettingActiveFinYearStart()
        Catch ex As Exception

        End Try

        Try
            GettingActiveFinYearEnd()
        Catch ex As Exception

        End Try

    End Sub
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click

        ' Both settings are turned off before the work and turned back on at both exits below.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' Handle the Input tab
        If TabControl1.SelectedTab.Name = "Input" Then
            ' Only the date parts are compared, so a start and end on the same day pass even if
            ' the start time is later in the day.
            If Me.Dtp_StartDate.Value.Date > Me.Dtp_EndDate.Value.Date Then
                MessageBox.Show("Check the Start and End Period Dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' The early return skips the restore at the end of the handler, so both settings
                ' are restored here first.
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Return
            Else
                InputTabCode()
            End If

        ElseIf TabControl1.SelectedTab.Name = "XML2XLS" Then
            XML2XLSCode()
            'Handle the XML2XLS tab

        End If


        EndProgressBar()
        Close()

        ' Restored after Close, so alerts and redraws resume only once the work and the form are
        ' finished.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub

End Class
