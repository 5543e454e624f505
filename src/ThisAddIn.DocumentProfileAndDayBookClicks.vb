' Click handlers for the add-in's command bar buttons, each of which opens a modal form or a
' workbook from a fixed folder. Most account handlers call TallyCrush first and then read the
' shared CrushTally field; the form is created and shown only when that field is not "Yes". The
' sample-data and checklist handlers rebuild their workbook from an embedded resource when the
' file is missing or the user asks for a fresh copy. Most handlers set Application.ScreenUpdating
' and DisplayAlerts back to True at the end, but some return early and skip that. Most handlers
' swallow exceptions in empty Catch blocks, so a failure usually ends the click with no message.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Object
Imports System.Management
Imports System.Net.Mail
Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Deployment.Application
Imports System.Runtime.InteropServices
Imports System
Imports System.Security.Principal
Imports Microsoft.Win32
Imports Ini.NET

Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    ''' <summary>
    ''' Excel's recent-files list must hold at least one entry before the history dialog opens. With
    ''' zero entries only an information box appears. This handler does not touch ScreenUpdating or
    ''' DisplayAlerts.
    ''' </summary>
    Private Sub Doc_Log_ExcelLog_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Doc_Log_ExcelLog.Click
        If Globals.ThisAddIn.Application.RecentFiles.Count >= 1 Then
            Dim Frm As New FrmWorkbookHistory
            Frm.ShowDialog()
        Else
            MessageBox.Show("No Files Found in the History", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' The form's results are loaded before it is shown, so an empty result grid can be detected
    ''' and reported without ever displaying an empty dialog.
    ''' </summary>
    Private Sub Doc_log_ActivitiesLog_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Doc_log_ActivitiesLog.Click
        Try
            Dim Frm As New Frm_TCAAT_ActivitiesLog
            Frm.LoadResultsInformation()
            ' On zero rows the form is disposed here because ShowDialog never ran. A shown dialog
            ' is left to the garbage collector after it closes.
            If Frm.DGVResults.RowCount = 0 Then
                MessageBox.Show("No Task(s) available.")
                Frm.Dispose()
                Exit Sub
            Else
                Frm.ShowDialog()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' These reset lines run after both a normal return and a caught exception, but not
        ' after the early Exit Sub above.
        Application.ScreenUpdating = True
        Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Runs in two separate Try blocks. The first only prevents reopening the sample workbook when
    ''' it is already the active one. The second chooses between a fresh copy and the saved copy,
    ''' then opens it.
    ''' </summary>
    Private Sub Doc_SampleData_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Doc_SampleData.Click
        Try
            Dim OpenBkname As String = Nothing
            ' With no workbook open, ActiveWorkbook is Nothing and reading FullName throws. The
            ' empty Catch turns that into "not already open" and falls through to the prompt.
            OpenBkname = Application.ActiveWorkbook.FullName
            If OpenBkname = pfFolderPath & "\PRISAREX\T_CAAT\TCAAT_Sample_Data.xlsx" Then
                MessageBox.Show("Sample data already opened.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        Try
            ' With YesNoCancel, closing the box counts as Cancel. Yes deletes the saved file so
            ' the next step rewrites it from the resource. No keeps the saved file, and Cancel
            ' returns before anything changes.
            Dim Result = MessageBox.Show("Do you want to open fresh sample data or already used one. " & vbCrLf & " Click ""Yes"" to load fresh sample data." & vbCrLf & " Click ""No"" to load saved sample data.", "eCAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)
            If Result = DialogResult.Yes Then
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\TCAAT_Sample_Data.xlsx") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\TCAAT_Sample_Data.xlsx")
                End If
            ElseIf Result = DialogResult.No Then
            ElseIf Result = DialogResult.Cancel Then
                Exit Sub
            End If

            ' At this point the file is missing either because Yes deleted it or because it never
            ' existed. For example, choosing No on first use still extracts a fresh copy, since
            ' there is no saved one yet.
            If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\TCAAT_Sample_Data.xlsx") Then
            Else
                SavefromResources(pfFolderPath & "\PRISAREX\T_CAAT\TCAAT_Sample_Data.xlsx", My.Resources.TCAAT_Sample_Data)
            End If
            ' The second existence check keeps Workbooks.Open from running when SavefromResources
            ' did not produce the file. Any exception in this block, such as one from File.Delete,
            ' is shown in an error box.
            If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\TCAAT_Sample_Data.xlsx") Then
                Application.Workbooks.Open(pfFolderPath & "\PRISAREX\T_CAAT\TCAAT_Sample_Data.xlsx")
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same Yes/No/Cancel and extract-then-open flow as the sample data, for the checklist
    ''' workbook, but with no check for an already active copy. Both nested Catch blocks are empty,
    ''' so any failure ends the click silently. Cancel returns before the final settings are
    ''' touched, because this handler never resets them.
    ''' </summary>
    Private Sub Doc_Checklist_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Doc_Checklist.Click
        Try
            Try
                Dim Result = MessageBox.Show("Do you want to open fresh sample data or already used one. " & vbCrLf & " Click ""Yes"" to load fresh Sample Data." & vbCrLf & " Click ""No"" to load saved sample data.", "eCAAT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)
                If Result = DialogResult.Yes Then
                    If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\Checklist_for_TCAAT.xlsx") Then
                        File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\Checklist_for_TCAAT.xlsx")
                    End If
                ElseIf Result = DialogResult.No Then
                ElseIf Result = DialogResult.Cancel Then
                    Exit Sub
                End If

                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\Checklist_for_TCAAT.xlsx") Then
                Else
                    SavefromResources(pfFolderPath & "\PRISAREX\T_CAAT\Checklist_for_TCAAT.xlsx", My.Resources.Checklist_for_TCAAT)
                End If
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\Checklist_for_TCAAT.xlsx") Then
                    Application.Workbooks.Open(pfFolderPath & "\PRISAREX\T_CAAT\Checklist_for_TCAAT.xlsx")
                End If

            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' TallyCrush is called for its own effects; the branch on CrushTally has no body. The only
    ''' other work here is restoring screen updating and alerts, which also runs after an exception.
    ''' </summary>
    Private Sub Doc_Rerun_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Doc_Rerun.Click
        Try
            TallyCrush()
            If CrushTally = "Yes" Then
            End If
        Catch ex As Exception
        End Try
        Application.ScreenUpdating = True
        Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Identical in behaviour to the rerun handler: call TallyCrush, ignore the result, then
    ''' restore both Excel settings.
    ''' </summary>
    Private Sub Doc_Refresh_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Doc_Refresh.Click
        Try
            TallyCrush()
            If CrushTally = "Yes" Then
            End If
        Catch ex As Exception
        End Try
        Application.ScreenUpdating = True
        Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Delegates directly, with no exception handling and no reset of Excel settings here.
    ''' </summary>
    Private Sub Doc_IndexSheets_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Doc_IndexSheets.Click
        eCAAT_IndexSheets()
    End Sub

    ''' <summary>
    ''' Screen updating is off while the modal form is open. Both settings are set back to True
    ''' afterwards, even if the form throws.
    ''' </summary>
    Private Sub Profile_GeneralInfo_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Profile_GeneralInfo.Click
        Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = True

        Try
            Dim Frm As New Frm_GeneralInfo
            Frm.ShowDialog()

        Catch ex As Exception

        End Try

        Globals.ThisAddIn.Application.DisplayAlerts = True
        Application.ScreenUpdating = True

    End Sub

    ''' <summary>
    ''' Any exception from creating or showing the form is swallowed, and both Excel settings are
    ''' still restored.
    ''' </summary>
    Private Sub Profile_MasterInfo_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Profile_MasterInfo.Click
        Try
            Dim Frm As New Frm_MasterInfo
            Frm.ShowDialog()
        Catch ex As Exception

        End Try
        Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    Private Sub Profile_Queries_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Profile_Queries.Click
        Try
            Dim Frm As New Frm_Queries
            Frm.ShowDialog()
        Catch ex As Exception

        End Try
        Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Both shared flags are cleared to False before TallyCrush runs, so they are reset even when
    ''' CrushTally is "Yes" and the form never opens.
    ''' </summary>
    Private Sub Acc_Daybok_Transactions_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Acc_Daybok_Transactions.Click
        AllGSTTrans_User = False
        AllGSTTrans_Custom = False
        Try
            TallyCrush()
            If CrushTally = "Yes" Then
            Else
                Dim Frm As New DayBook_Ledger
                Frm.ShowDialog()
            End If
        Catch ex As Exception

        End Try
        Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' An unsaved active workbook is first saved into a per-user temporary folder, and then the
    ''' ledger voucher form opens. If that save fails, for example when no workbook is open, the
    ''' inner Catch still lets the form open.
    ''' </summary>
    Private Sub Acc_Daybok_BillWiseTransactions_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Acc_Daybok_BillWiseTransactions.Click
        Try
            TallyCrush()
            If CrushTally = "Yes" Then
            Else
                Try
                    Dim OpenBkname As String = Nothing
                    OpenBkname = Application.ActiveWorkbook.FullName

                    ' A saved workbook's FullName includes a directory, so it contains "\" or "/". An
                    ' unsaved workbook has only its window name, such as "Book1". Only that case
                    ' is saved to the temporary folder first.
                    If (OpenBkname.Contains("\") Or OpenBkname.Contains("/")) = True Then
                    Else
                        Dim ActivityName As String
                        ' The suffix is the current date and time down to the millisecond, so
                        ' each run gets its own file name.
                        ActivityName = "LedgerVoucher" & Now.ToString("yyyyMMddHHmmssfff")
                        ' The path has the form C:\ProgramData\PRISAREX\T_CAAT\<user
                        ' name>\TemporaryFiles\LedgerVoucher plus 17 digits plus .xlsx, since
                        ' yyyyMMddHHmmssfff yields 4+2+2+2+2+2+3 digits. After SaveAs the
                        ' workbook's FullName contains that path, so a later click finds a "\" and
                        ' skips saving again.
                        Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" + Environment.UserName + "\TemporaryFiles\" + ActivityName + ".xlsx", Excel.XlFileFormat.xlOpenXMLWorkbook, CreateBackup:=False)
                    End If
                Catch ex As Exception

                End Try
                Dim Frm As New Frm_LedgerVoucherFinal
                Frm.ShowDialog()
            End If
        Catch ex As Exception

        End Try
        Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Opens the same form as the bill-wise handler but without first saving an unsaved active
    ''' workbook.
    ''' </summary>
    Private Sub Acc_Daybok_Ledger_Voucher_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Acc_Daybok_Ledger_Voucher.Click
        Try
            TallyCrush()
            If CrushTally = "Yes" Then
            Else
                Dim Frm As New Frm_LedgerVoucherFinal
                Frm.ShowDialog()
            End If
        Catch ex As Exception

        End Try
        Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Cash, bank, cash-and-bank and bank summary handlers all follow the same shape: TallyCrush,
    ''' then the form only when CrushTally is not "Yes", then restore settings.
    ''' </summary>
    Private Sub ACC_Daybok_Cash_Trans_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles ACC_Daybok_Cash_Trans.Click
        Try
            TallyCrush()
            If CrushTally = "Yes" Then
            Else
                Dim Frm As New Frm_CashBookCol
                Frm.ShowDialog()
            End If
        Catch ex As Exception

        End Try
        Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    Private Sub Acc_Daybok_Bank_Trans_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Acc_Daybok_Bank_Trans.Click
        Try
            TallyCrush()
            If CrushTally = "Yes" Then
            Else
                Dim Frm As New Frm_BankBook
                Frm.ShowDialog()
            End If
        Catch ex As Exception

        End Try
        Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    Private Sub Acc_Daybok_CashBank_Trans_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Acc_Daybok_CashBank_Trans.Click
        Try
            TallyCrush()
            If CrushTally = "Yes" Then
            Else
                Dim Frm As New Frm_CashBankTransation
                Frm.ShowDialog()
            End If
        Catch ex As Exception

        End Try
        Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    Private Sub Acc_Daybok_Bank_Grp_Summary_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Acc_Daybok_Bank_Grp_Summary.Click
        Try
            TallyCrush()
            If CrushTally = "Yes" Then
            Else
                Dim Frm As New Frm_BankSummary
                Frm.ShowDialog()
            End If
        Catch ex As Exception

        End Try
        Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Applies the same unsaved-workbook save as the bill-wise handler, using the file name prefix
    ''' ConsolidateLedger and the same 17-digit timestamp, before opening the consolidation form.
    ''' </summary>
    Private Sub Acc_Daybok_ConsolidateLedgers_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Acc_Daybok_ConsolidateLedgers.Click
        Try
            TallyCrush()
            If CrushTally = "Yes" Then
            Else
                Try
                    Dim OpenBkname As String = Nothing
                    OpenBkname = Application.ActiveWorkbook.FullName
                    If (OpenBkname.Contains("\") Or OpenBkname.Contains("/")) = True Then
                    Else
                        Dim ActivityName As String
                        ActivityName = "ConsolidateLedger" & Now.ToString("yyyyMMddHHmmssfff")
                        Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" + Environment.UserName + "\TemporaryFiles\" + ActivityName + ".xlsx", Excel.XlFileFormat.xlOpenXMLWorkbook, CreateBackup:=False)

                    End If
                Catch ex As Exception

                End Try
                Dim Frm As New Frm_ConsolidateLedgers
                Frm.ShowDialog()
            End If
        Catch ex As Exception

        End Try

        Application.ScreenUpdating = True

        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' No CrushTally check is made here. On a normal return, Exit Sub skips the resets. Only an
    ''' exception jumps to M1, so ScreenUpdating and DisplayAlerts are restored only on the failure
    ''' path.
    ''' </summary>
    Private Sub Acc_Trial_Bal_Closing_Ledger_Bal_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Acc_Trial_Bal_Closing_Ledger_Bal.Click
        Try
            Dim F As New Frm_TallyTrialBalance

            F.ShowDialog()
        Catch ex As Exception
            GoTo M1
        End Try
        Exit Sub
M1:
        Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' The user must confirm first, and answering No returns without restoring Excel settings. On
    ''' Yes, TransType must be set before Load_Records, because it selects group-wise data. The form
    ''' is loaded but never shown with ShowDialog.
    ''' </summary>
    Private Sub Acc_Trans_Sumy_Groupwise_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Acc_Trans_Sumy_Groupwise.Click
        Dim result = MessageBox.Show("Do you want to import ""Trial Balance with Group wise Transaction details"" from Tally? ", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If (result = DialogResult.Yes) Then
            Try
                TallyCrush()
                If CrushTally = "Yes" Then
                Else
                    Application.ScreenUpdating = False
                    Dim F As New Frm_TrialOpTrans
                    F.TransType = "Group"

                    F.Load_Records()
                    ' Either branch releases the form. An empty grid calls Close, and any rows
                    ' lead to Dispose.
                    If F.Dgv_TrailBalance.Rows.Count = 0 Then
                        F.Close()
                    Else
                        F.Dispose()
                    End If
                    Application.ScreenUpdating = True

                End If
            Catch ex As Exception
            End Try
        Else
            Exit Sub
        End If
        ' This reset also covers the exception path, where the ScreenUpdating = True inside the
        ' Try block was never reached.
        Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Follows the group-wise flow with TransType "Ledger". Unlike the group-wise handler, it
    ''' restores both settings on the No answer too, and it resets ScreenUpdating inside the Catch
    ''' as well.
    ''' </summary>
    Private Sub Acc_Trans_Sumy_Ledgerwise_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Acc_Trans_Sumy_Ledgerwise.Click
        Dim result = MessageBox.Show("Do you want to import ""Trial Balance with Ledger wise Transaction details"" from Tally? ", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If (result = DialogResult.Yes) Then
            Try
                TallyCrush()
                If CrushTally = "Yes" Then
                Else
                    Application.ScreenUpdating = False
                    Dim F As New Frm_TrialOpTrans
                    F.TransType = "Ledger"

                    F.Load_Records()
                    Application.ScreenUpdating = True
                    If F.Dgv_TrailBalance.Rows.Count = 0 Then
                        F.Close()
                    Else
                        F.Dispose()
                    End If
                    Application.ScreenUpdating = True

                End If
            Catch ex As Exception
                Application.ScreenUpdating = True
            End Try
            Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Else
            Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End If
    End Sub
    ''' <summary>
    ''' Records are loaded without showing the form. On that success path, Exit Sub skips the final
    ''' resets. The resets run only when CrushTally is "Yes" or an exception is caught.
    ''' </summary>
    Private Sub Acc_Trans_Sumy_LedgerAndGrup_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Acc_Trans_Sumy_LedgerAndGrup.Click
        Try
            TallyCrush()
            If CrushTally = "Yes" Then
            Else
                Dim F As New Frm_Tally_TBReport

                F.Load_Records()
                ' An empty grid calls Close, and then Dispose runs in every case, so the form is
                ' released whether or not rows were loaded.
                If F.Dgv_TrailBalance.Rows.Count = 0 Then
                    F.Close()
                End If
                F.Dispose()
                Exit Sub

            End If
        Catch ex As Exception
        End Try
        Application.ScreenUpdating = True

        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub

    ''' <summary>
    ''' TallyCrush decides via CrushTally whether the form opens, and both settings are restored
    ''' afterwards, including after an exception.
    ''' </summary>
    Private Sub Acc_Trial_Bal_Ledgerwithgroups_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Acc_Trial_Bal_Ledgerwithgroups.Click
        Try
            TallyCrush()
            If CrushTally = "Yes" Then
            Else
                Dim F As New Frm_TranwithOption
                F.ShowDialog()
            End If
        Catch ex As Exception
        End Try
        Application.ScreenUpdating = True

        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Uses the same TallyCrush gate as the other trial balance options, opening the period-wise
    ''' form only when CrushTally is not "Yes".
    ''' </summary>
    Private Sub Acc_Trial_Bal_PeriodWise_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Acc_Trial_Bal_PeriodWise.Click
        Try
            TallyCrush()
            If CrushTally = "Yes" Then
            Else
                Dim F As New Frm_TrialBalGroupItemwise
                F.ShowDialog()
            End If
        Catch ex As Exception
        End Try
        Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
