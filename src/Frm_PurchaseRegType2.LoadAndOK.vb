' Handles the purchase-register extract dialog: on load it sets the quick-tip text and default
' fiscal-year dates, and on OK it runs the extraction and then the checked reports.
' Purchase_ExtractNewLogic must set Deleted_ShtName to the vouchers sheet, which the reports read
' after the workbook is saved. That sheet is then kept and selected, or deleted, according to
' Chk_PurchaseVoucher_Ext. Excel alerts and screen updating stay off during the run and are turned
' back on at either exit.
Partial Public Class Frm_PurchaseRegType2
    Inherits Form

    Private Sub Frm_PurchaseRegType2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'quick Tooptip Commands
        If GSTCAAT_SelectState Then
            QuickTip = "Purchase - Extract"
        ElseIf TCAAT_Pro_SelectState Then
            QuickTip = "Purchase-Extract"
        Else
            QuickTip = "Purchase - Extract"
        End If
        'default date selection
        Try
            Dim EndYr As Integer
            ' Builds an April-to-March year. In May, EndYr is this year, so the range is 1 April
            ' of last year to 31 March of this year. In August it is 1 April of this year to 31
            ' March of next year.
            If Date.Today.Month < 7 Then
                EndYr = Date.Today.Year
            Else
                EndYr = Date.Today.Year + 1
            End If
            Dim strt_date As New Date(EndYr - 1, 4, 1)
            Dim end_date As New Date(EndYr, 3, 31)
            Dtp_StartDate_Ext.Value = strt_date
            Dtp_EndDate_Ext.Value = end_date
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        'Help info
        Try
            ' TCAAT_Pro_SelectState is tested first, so it decides the help file when both flags
            ' are set.
            If TCAAT_Pro_SelectState = True Then
                Help.ShowHelp(Me, gReHelpFile_TCPro, HelpNavigator.Topic, "Extract(PurchaseRegister).html")
            ElseIf GSTCAAT_SelectState Then
                Help.ShowHelp(Me, GSTCAAT_gReHelpFile, HelpNavigator.Topic, "Extract(PurchaseRegister).html")
            Else
                Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "Extract(PurchaseRegister).html")
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Alerts stay off so that sheet deletion later on does not stop for a confirmation prompt.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        STartProgressBar()
        Try
            Purchase_ExtractNewLogic()
        Catch ex As Exception
            EndProgressBar()
        End Try
        ' Without a voucher sheet there is nothing to report on, select or delete, so the run
        ' ends here and the form stays open.
        If Deleted_ShtName Is Nothing Then
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End If


        Try
            ' The reports below query the workbook's file, so the vouchers sheet is saved first.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            If Chk_PE_Group.Checked Then
                Extract_OnlyPurchase_Group()
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        ' Each report has its own Try, so a failure in one ends the progress bar but the later
        ' checked reports still run.
        Try
            If Chk_PE_Summary.Checked Then
                Extract_OnlyPurchase_Summary()
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try
        Try
            If Chk_PE_Details.Checked Then
                Extract_OnlyPurchase_Details()
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try


        If Chk_PurchaseVoucher_Ext.Checked = True Then
            Globals.ThisAddIn.Application.Sheets(Deleted_ShtName & "").Select()
        Else
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Sheets(Deleted_ShtName & "").Delete()
            Catch ex As Exception
                ' If deleting by name fails, the sheet is selected and deleted through the active
                ' window instead.
                Globals.ThisAddIn.Application.Sheets(Deleted_ShtName & "").Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
            End Try
        End If

        ' The form closes before the progress bar ends and Excel's settings are restored.
        Me.Close()
        EndProgressBar()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

End Class
