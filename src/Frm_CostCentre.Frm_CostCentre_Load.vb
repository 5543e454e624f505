' Sets up a cost-centre transactions form inside an Excel add-in. On load it picks a help-topic
' key and shows or hides the data-source radio buttons by educational mode. It then fills the
' extraction date pickers and the month field from the active financial year, and reads the
' installed Excel ProgID from the registry. Each load step has its own Try with an empty Catch, so
' a failing step leaves its control or value unchanged while later steps still run. The two source
' radio buttons hide or show GroupBox4, Cancel closes the form and turns Excel's screen updating
' and alerts back on, and Help opens a topic in the help file.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.Win32
Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    Friend WithEvents CC_Ext_StrDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents CC_Ext_EndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Chk_Ext_CCVouchers As System.Windows.Forms.CheckBox
    Friend WithEvents Rb_AllVouchers As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Ext_Revenue As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_MonthlyRevenue As System.Windows.Forms.RadioButton
    Friend WithEvents Chk_CostCentre_Ledgers As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_CCLedger_SepWorkSheets As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Trans_Ledgers As System.Windows.Forms.CheckedListBox
    Friend WithEvents DGV_CCLedgers As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn50 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn51 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn52 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn69 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn70 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn71 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn72 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn75 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn76 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn77 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn78 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn79 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn139 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn140 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn141 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn142 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn143 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn144 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn145 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn146 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn147 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn148 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn149 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn150 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn151 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn152 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn153 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn154 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn155 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn156 As System.Windows.Forms.DataGridViewTextBoxColumn

    Private Sub Frm_CostCentre_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' QuickTip gets one of two spellings of the same topic key, depending on
        ' TCAAT_Pro_SelectState.
        If TCAAT_Pro_SelectState Then
            QuickTip = "CostCentre-Transactions"
        Else
            QuickTip = "Cost Centre - Transactions"
        End If
        ' EducationalMode runs before EduMode is tested, so the test below sees whatever value
        ' that call leaves.
        EducationalMode()
        ' Rb_TallyGateway is made visible in both branches, so educational mode only decides
        ' whether Rb_Custom can be chosen.
        If EduMode = "Yes" Then
            Rb_TallyGateway.Visible = True
            Rb_Custom.Visible = False
        Else
            Rb_TallyGateway.Visible = True
            Rb_Custom.Visible = True
        End If

        ' The start and end lookups sit in separate Try blocks, so a failed start lookup does not
        ' skip the end lookup; StartYear and EndYear keep their earlier values on failure.
        Try
            GettingActiveFinYearStart()
        Catch ex As Exception

        End Try

        Try
            GettingActiveFinYearEnd()
        Catch ex As Exception

        End Try

        ' Both pairs of date pickers get the same year bounds, but they share one Try, so an
        ' exception on any assignment skips the assignments after it.
        Try

            Ext_StrDate.Text = StartYear
            Ext_EndDate.Text = EndYear


            CC_Ext_StrDate.Text = StartYear
            CC_Ext_EndDate.Text = EndYear

        Catch ex As Exception

        End Try

        Try
            M_CC_Txt_FinYear.Text = Mon_Year

        Catch ex As Exception

        End Try

        Try
            ' Each OpenSubKey returns Nothing when its key is missing, so the next call throws
            ' and the Catch leaves msoffice as Nothing. The default value of CurVer holds the
            ' ProgID of the installed Excel version.
            Dim rk As RegistryKey = Nothing
            Using parentKey As RegistryKey = My.Computer.Registry.ClassesRoot.OpenSubKey("Excel.Application", False)
                rk = parentKey.OpenSubKey("CurVer", False)
            End Using
            ' If CurVer has no default value, GetValue returns Nothing and ToString throws, which
            ' the Catch absorbs, leaving msoffice as it was.
            msoffice = rk.GetValue("").ToString
            ' rk was opened from parentKey but lives outside the Using block, so it is closed
            ' explicitly after its value is read.
            rk.Close()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Setting ScreenUpdating and DisplayAlerts back to True lets Excel redraw and show prompts
    ''' again after the form is gone.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Try
            ' Any failure to open the help file or topic is swallowed, so a missing help file
            ' leaves the form open with no message.
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "CostCentreTransactions.html")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Rb_TallyGateway_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_TallyGateway.CheckedChanged
        ' CheckedChanged fires both on the button being cleared and on the one being set, so only
        ' the newly checked button acts. Choosing the gateway hides GroupBox4, and choosing Custom
        ' shows it again.
        If Rb_TallyGateway.Checked = True Then
            GroupBox4.Visible = False
        End If
    End Sub

    Private Sub Rb_Custom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_Custom.CheckedChanged
        If Rb_Custom.Checked = True Then
            GroupBox4.Visible = True
        End If
    End Sub


End Class
