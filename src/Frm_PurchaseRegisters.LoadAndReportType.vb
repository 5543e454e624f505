' Loads the purchase-registers form, wires the three report-type radio buttons to their option
' groups and runs the chosen report. On load it sets the voucher date pickers and reads the
' registered Excel version into msoffice, which LedgersList compares against. OK dispatches to one
' report routine and then turns Excel's screen updating and alerts back on.
Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The three option groups share one place on the form; the one for the checked report type
    ''' is shown. The dates start at the financial year (April to March) that holds today.
    ''' </summary>
    Private Sub Frm_PurchaseRegisters_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        QuickTip = "Purchase - Vouchers"
        ShowReportGroup()
        Try
            ' In month 2 of year Y, fromYear is Y, giving 1 April Y-1 to 31 March Y. In month 5 it
            ' is Y+1, giving 1 April Y to 31 March Y+1.
            Dim fromYear As Integer = If(DateTime.Today.Month < 4, DateTime.Today.Year, DateTime.Today.Year + 1)
            Dtp_StartDate_Vch.Value = New DateTime(fromYear - 1, 4, 1)
            Dtp_EndDate_Vch.Value = New DateTime(fromYear, 3, 31)
        Catch ex As Exception
        End Try
        Try
            ' If either key is absent, OpenSubKey returns Nothing and the chained call throws. The
            ' Catch then leaves msoffice unchanged.
            Dim key As Microsoft.Win32.RegistryKey = My.Computer.Registry.ClassesRoot.OpenSubKey("Excel.Application", False).OpenSubKey("CurVer", False)
            msoffice = key.GetValue("").ToString()
            key.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ShowReportGroup()
        Grp_Vouchers.Visible = Rb_Vouchers.Checked
        Grp_Extract.Visible = Rb_Extract.Checked
        Grp_Columnar.Visible = Rb_Columnar.Checked
    End Sub

    Private Sub Rb_ReportType_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Vouchers.CheckedChanged, Rb_Extract.CheckedChanged, Rb_Columnar.CheckedChanged
        ShowReportGroup()
    End Sub

    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        If Rb_Vouchers.Checked = True Then
            Code4Vouchers()
        ElseIf Rb_Extract.Checked = True Then
            Code4Extract()
        ElseIf Rb_Columnar.Checked = True Then
            Purchase_Columnar()
        End If
        ' These run after whichever branch ran, restoring settings the report routines turn off.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        ' The lines after Close still run, so Excel's settings are restored even though the form
        ' is closing.
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        Try
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "PurchaseRegistersVouchers.html")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim quicktip As New Frm_TCAAT_TipOftheDay()
        quicktip.ShowDialog()
    End Sub

End Class
