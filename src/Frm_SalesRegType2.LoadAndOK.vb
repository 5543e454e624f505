Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.Common

Partial Public Class Frm_SalesRegType2
    Inherits System.Windows.Forms.Form

    Private Sub Frm_SalesRegType2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ''======================================HELP
        If GSTCAAT_SelectState = True Then
            QuickTip = "Sales - Extract"
        Else
            If TCAAT_Pro_SelectState = True Then
                QuickTip = "Sales-Extract"
            Else
                QuickTip = "Sales - Extract"
            End If
        End If
        ''======================================

        Dim dtpStartdate As Date
        Dim dtpEndDate As Date
        Try
            Dim FyYear As Integer
            Dim FyMonth As Integer = DateTime.Today.Month
            ' The financial year runs April to March. In January to June this picks the year
            ' ending next March; in July to December it picks the year ending the following March.
            ' For example, in May of year Y the range is 1 Apr Y-1 to 31 Mar Y, and in September
            ' of Y it is 1 Apr Y to 31 Mar Y+1.
            If FyMonth < 7 Then
                FyYear = DateTime.Today.Year
            Else
                FyYear = DateTime.Today.Year + 1
            End If

            ' Day and month are fixed and valid, so only the year can vary here.
            dtpStartdate = New Date(FyYear - 1, 4, 1)
            dtpEndDate = New Date(FyYear, 3, 31)

            Dtp_StartDate_Ext.Value = dtpStartdate
            Dtp_EndDate_Ext.Value = dtpEndDate
        Catch ex As Exception
        End Try

    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Try
            ' The Pro help file wins when both the Pro and GST flags are set.
            If TCAAT_Pro_SelectState = True Then
                System.Windows.Forms.Help.ShowHelp(Me, gReHelpFile_TCPro, HelpNavigator.Topic, "Extract(SalesRegister).html")
            ElseIf GSTCAAT_SelectState = True Then
                System.Windows.Forms.Help.ShowHelp(Me, GSTCAAT_gReHelpFile, HelpNavigator.Topic, "Extract(SalesRegister).html")
            Else
                System.Windows.Forms.Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "Extract(SalesRegister).html")
            End If

        Catch ex As Exception
        End Try
    End Sub
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click

        ' Alerts stay off so deleting a sheet raises no confirmation prompt. Both settings are
        ' restored when the handler reaches its last lines or when the main extract fails.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        'For Progress bar
        STartProgressBar()

        ' Each later extract has its own Try, so a failure in one still lets the following reports
        ' and the sheet handling run. A failure in the main extract stops the handler.
        Try
            Sales_ExtractNewLogic()
        Catch ex As Exception
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        '' Extract only Sales & saving other series ''
        Try
            ' The reports below query the workbook's file, so the vouchers sheet is saved first.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            ''sales summary & details report
            If Chk_SE_Group.Checked = True Then
                Extract_OnlySales_Group()
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_SE_Summary.Checked = True Then
                Extract_OnlySales_Summary()
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try

        Try
            If Chk_SE_Details.Checked = True Then
                Extract_OnlySales_Details()
            End If
        Catch ex As Exception
            EndProgressBar()
        End Try
        ' When the sheet is kept, selecting it leaves it as the active sheet once the form closes.
        If Chk_SalesVoucher_Ext.Checked = True Then
            Try
                Globals.ThisAddIn.Application.Sheets(Deleted_ShtName & "").Select()
            Catch ex As Exception
            End Try
        Else
            Try
                ' Alerts are set off again here, so the delete does not prompt even if an earlier
                ' step turned them back on.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Sheets(Deleted_ShtName & "").Delete()
            Catch ex As Exception
                '' Used for customer type deleted report
                Try
                    Globals.ThisAddIn.Application.Sheets(Deleted_ShtName & "").Select()
                    ' This fallback deletes through the window's selected sheets instead of through
                    ' the Sheets collection.
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                Catch ex2 As Exception
                End Try
            End Try
        End If

        Me.Close()
        EndProgressBar()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub

End Class
