' An Excel add-in dialog that extracts journal vouchers for a chosen period and then builds
' optional reports from them. On load it picks a quick-tip label from the active product flag and
' preloads the date pickers with an April-to-March financial year. OK runs four stages in a fixed
' order: the voucher extraction, then a workbook save, then the group, summary and detail reports,
' each only if its box is ticked. Each stage has its own Try, so a failure ends the progress bar
' but later stages still run. Last, the sheet named by Deleted_ShtName is kept and selected, or
' deleted when the voucher box is clear.
Partial Public Class Frm_JournalType1
    Inherits System.Windows.Forms.Form
    Private components As System.ComponentModel.IContainer
    Dim StartDate1 As String = Nothing
    Dim EndDate1 As String = Nothing

    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_TallyGateway_Ext As System.Windows.Forms.RadioButton
    Friend WithEvents Grp_Ext_Period As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Rb_Custom_Ext As System.Windows.Forms.RadioButton
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents Dtp_EndDate_Ext As System.Windows.Forms.DateTimePicker
    Friend WithEvents Dtp_StartDate_Ext As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Btn_QuickTip As System.Windows.Forms.Button
    Friend WithEvents Chk_JournalVoucher As System.Windows.Forms.CheckBox
    Friend WithEvents Dgv_JournalVoucher As System.Windows.Forms.DataGridView
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Rb_Group_Ext As System.Windows.Forms.RadioButton
    Friend WithEvents Chk_SelectAll_Ext As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_JE_Group As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_JE_Summary As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_JE_Details As System.Windows.Forms.CheckBox

    Dim Deleted_ShtName As String

    Private Sub Frm_JournalType1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If GSTCAAT_SelectState = True Then
            QuickTip = "Journal - Extract"
        ElseIf TCAAT_Pro_SelectState = True Then
            QuickTip = "Journal-Extract"
        Else
            QuickTip = "Journal - Extract"
        End If
        Try
            Dim Start_year As Integer
            Dim EndDate As Date
            Dim StartDate As Date
            ' Months 1 to 6 fall in the year that ends this March, and months 7 to 12 move to the
            ' next one. For example, month 5 of year Y gives 1 April Y-1 to 31 March Y, and month
            ' 8 gives 1 April Y to 31 March Y+1.
            If Date.Today.Month < 7 Then
                Start_year = Date.Today.Year
            Else
                Start_year = Date.Today.Year + 1
            End If

            StartDate = New Date(Start_year - 1, 4, 1)
            EndDate = New Date(Start_year, 3, 31)
            Dtp_StartDate_Ext.Value = StartDate
            Dtp_EndDate_Ext.Value = EndDate
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Try
            ' The Pro flag is tested before the GST flag, which is the reverse of the order in the
            ' load handler. The same topic page is opened from whichever help file is chosen.
            If TCAAT_Pro_SelectState = True Then
                Help.ShowHelp(Me, gReHelpFile_TCPro, HelpNavigator.Topic, "JournalRegister(Extract).html")
            ElseIf GSTCAAT_SelectState = True Then
                Help.ShowHelp(Me, GSTCAAT_gReHelpFile, HelpNavigator.Topic, "JournalRegister(Extract).html")
            Else
                Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "JournalRegister(Extract).html")
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' Alerts and screen updates stay off for the whole run, and are switched back on only at
        ' the end of this handler.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Call STartProgressBar()
        Try
            Call Journal_ExtractNewLogic()
        Catch ex As Exception
            ' Errors are swallowed after the progress bar is stopped, so the save and the reports
            ' below still run even if extraction fails.
            Call EndProgressBar()
        End Try

        Try
            ' The reports below query the workbook's file, so the vouchers sheet is saved first.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            If Chk_JE_Group.Checked = True Then
                Call Extract_OnlyJournal_Group()
            End If
        Catch ex As Exception
            Call EndProgressBar()
        End Try

        Try
            If Chk_JE_Summary.Checked = True Then
                Call Extract_OnlyJournal_Summary()
            End If
        Catch ex As Exception
            Call EndProgressBar()
        End Try

        Try
            If Chk_JE_Details.Checked = True Then
                Call Extract_OnlyJournal_Details()
            End If
        Catch ex As Exception
            Call EndProgressBar()
        End Try

        If Chk_JournalVoucher.Checked = True Then
            ' With the voucher box ticked, the vouchers sheet is kept and brought to the front.
            Try
                Globals.ThisAddIn.Application.Sheets.Item(Deleted_ShtName & "").Select()
            Catch ex As Exception
            End Try
        Else
            Try
                ' Alerts are set off again just before the delete, so Excel's confirmation prompt
                ' does not block it.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Sheets.Item(Deleted_ShtName & "").Delete()
            Catch ex As Exception
                Try
                    ' If the direct delete throws, the sheet is selected and deleted through the
                    ' active window instead. A failure there too is ignored.
                    Globals.ThisAddIn.Application.Sheets.Item(Deleted_ShtName & "").Select()
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                Catch ex2 As Exception
                End Try
            End Try
        End If
        ' The form closes before the progress bar ends and before Excel's alerts and screen
        ' updates are restored.
        Me.Close()
        Call EndProgressBar()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
End Class
