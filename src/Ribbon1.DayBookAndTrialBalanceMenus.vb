' These ribbon menu handlers start the Tally day book and trial balance exports. Each handler
' first calls TallyCrush and stops early when that leaves CrushTally equal to "Yes". If the active
' workbook has never been saved, the handler saves it into the per-user TemporaryFiles folder,
' then shows the export form modally or, for the group-wise trial balance, loads its records
' directly. Before the work starts, some handlers set the shared TCAAT_Pro_SelectState or
' TCAAT_Audit_SelectState flag from the clicked button's Id, and they clear it afterwards. On the
' normal path, each handler ends by restoring Excel's ScreenUpdating and DisplayAlerts and sending
' a usage event on a background task.
Imports System.Data.OleDb
Imports System.Security.Cryptography.X509Certificates
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports Newtonsoft.Json

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    Private Sub Mnu_tCAAT_Document_LedgerVoucher_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_LedgerVouchers.Click
        ' If the sender is not a RibbonButton, TryCast yields Nothing, and reading Id then throws
        ' before any Try block is entered.
        Dim MnuItem = TryCast(sender, RibbonButton)
        ' The button Id decides which mode flag the form will see. An Id that matches neither
        ' value leaves both flags as they were.
        If MnuItem.Id = "Mnu_TCAATPro_LedgerVouchers" Then
            TCAAT_Pro_SelectState = True
        ElseIf MnuItem.Id = "Mnu_TA_LedgerVouchers" Then
            TCAAT_Audit_SelectState = True
        End If
        Try
            TallyCrush()

            ' Exit Try skips the save and the form, but it still runs the state restore, flag
            ' reset and usage call after End Try.
            If CrushTally = "Yes" Then Exit Try

            ' This inner Try swallows any failure of FullName or SaveAs, so the form still opens
            ' on an unsaved workbook.
            Try
                Dim Workversion As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                ' A FullName without a backslash or forward slash means the workbook has never been saved. Only
                ' such workbooks are saved into the per-user TemporaryFiles folder, so the form
                ' always works on a workbook with a file path.
                If Workversion.Contains("\") Or Workversion.Contains("/") Then
                Else
                    ' The name uses the current date and time down to the millisecond, so 5 Jan
                    ' 2024 at 10:07:02.045 gives "LedgerVoucher_20240105_100702_045.xlsx".
                    Dim Wk_Versionname As String = "LedgerVoucher_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & System.Environment.UserName & "\TemporaryFiles\" & Wk_Versionname & ".xlsx", FileFormat:=Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbook)
                End If
            Catch ex As Exception

            End Try

            ' ShowDialog blocks until the form closes, so the flags stay set for the whole time
            ' the form is running.
            Dim frm As New Frm_LedgerVoucherFinal
            frm.ShowDialog()
        Catch ex As Exception
        End Try
        ' Both settings are restored on every path that reaches here, even after a swallowed
        ' exception, so Excel is not left silent or frozen.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        TCAAT_Pro_SelectState = False
        TCAAT_Audit_SelectState = False
        Try
            ' The labels are read when the task runs, not when it is queued. This Try only catches
            ' errors raised while scheduling the task, not errors thrown inside Add_MixPanel.
            Task.Run(Function() GlobalFunctions.Add_MixPanel("DayBook - " & Mnu_TCAAT_LedgerVouchers.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Accounting.Label))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This handler follows the same flow as the ledger voucher one, but it checks again after the
    ''' save and refuses to open the form while the workbook still has no path.
    ''' </summary>
    Private Sub Mnu_BankCashTransaction_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_BankCashTransaction.Click
        Dim MnuItem = TryCast(sender, RibbonButton)
        If MnuItem.Id = "Mnu_TCAATPro_CashBankTransactions" Then
            TCAAT_Pro_SelectState = True
        ElseIf MnuItem.Id = "Mnu_TA_CashBankTrans" Then
            TCAAT_Audit_SelectState = True
        End If
        Try
            TallyCrush()

            If CrushTally = "Yes" Then Exit Try
            Dim ActWkb As String
            Dim ActWkbfull As String

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim Workversion As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                If Workversion.Contains("\") Or Workversion.Contains("/") Then
                Else
                    ' The name is based on the workbook's own name, so "Book1" on 5 Jan 2024 at
                    ' 10:07:02.045 becomes "Book1_20240105_100702_045.xlsx".
                    Dim Wk_Versionname As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & System.Environment.UserName & "\TemporaryFiles\" & Wk_Versionname & ".xlsx", FileFormat:=Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbook)
                End If
            Catch ex As Exception

            End Try

            ActWkb = Nothing
            ActWkbfull = Nothing

            ActWkb = Globals.ThisAddIn.Application.ActiveWorkbook.Name
            ActWkbfull = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

            ' If the SaveAs above failed and its error was swallowed, FullName still has no
            ' separator, and the user is told to save instead.
            If ActWkbfull.Contains("\") Or ActWkbfull.Contains("/") Then
            Else
                MessageBox.Show("Please save the workbook, before performing this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                ' Exit Sub here leaves TCAAT_Pro_SelectState and TCAAT_Audit_SelectState as set
                ' above, and it skips the usage call.
                Exit Sub
            End If

            ' ActWkb is read after the save, so it holds the new file name, for example
            ' "Book1_20240105_100702_045.xlsx", and the lookup by name finds the saved workbook.
            Globals.ThisAddIn.Application.Workbooks.Item(ActWkb).Activate()

            Dim Frm_cashBank As New Frm_CashBankTransation
            Frm_cashBank.ShowDialog()
        Catch ex As Exception
        End Try
        TCAAT_Pro_SelectState = False
        TCAAT_Audit_SelectState = False
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Try
            Task.Run(Function() GlobalFunctions.Add_MixPanel("DayBook - " & Mnu_TCAAT_BankCashTransaction.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Accounting.Label))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This handler does not read the sender and sets no mode flag. Otherwise it follows the
    ''' save-then-show pattern of the handlers above.
    ''' </summary>
    Private Sub Mnu_tCAAT_Document_BankSummary_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_BankGroupSummary.Click
        Try
            TallyCrush()

            If CrushTally = "Yes" Then Exit Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim Workversion As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                If Workversion.Contains("\") Or Workversion.Contains("/") Then
                Else
                    Dim Wk_Versionname As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & System.Environment.UserName & "\TemporaryFiles\" & Wk_Versionname & ".xlsx", FileFormat:=Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbook)
                End If
            Catch ex As Exception

            End Try

            Dim Frm_Bank As New Frm_BankSummary
            Frm_Bank.ShowDialog()
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Try
            Task.Run(Function() GlobalFunctions.Add_MixPanel("DayBook - " & Mnu_TCAAT_BankGroupSummary.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Accounting.Label))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Mnu_ConsolidateLegders_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_ConsolidateLegders.Click
        Dim MnuItem = TryCast(sender, RibbonButton)
        ' Only the audit flag applies to consolidation, so any other Id opens the form with both
        ' flags as they were.
        If MnuItem.Id = "Mnu_TA_ConsolidateLedgers" Then
            TCAAT_Audit_SelectState = True
        End If
        Try
            TallyCrush()

            If CrushTally = "Yes" Then Exit Try
            Try
                Dim Workversion As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                If Workversion.Contains("\") Or Workversion.Contains("/") Then
                Else
                    ' Unlike most other handlers, which build the name from the workbook's own
                    ' name, this one uses a fixed prefix plus the timestamp.
                    Dim Wk_Versionname As String = "ConsolidateLedger_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & System.Environment.UserName & "\TemporaryFiles\" & Wk_Versionname & ".xlsx", FileFormat:=Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbook)
                End If

            Catch ex As Exception

            End Try

            Dim Frm_Bank As New Frm_ConsolidateLedgers
            Frm_Bank.ShowDialog()
        Catch ex As Exception
        End Try

        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        TCAAT_Audit_SelectState = False
        Try
            Task.Run(Function() GlobalFunctions.Add_MixPanel("DayBook - " & Mnu_TCAAT_ConsolidateLegders.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Accounting.Label))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The Pro flag is set only for the matching Id. No audit variant is checked here.
    ''' </summary>
    Private Sub Mnu_tCAAT_TallyTrailBalance_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_ClosingLedgerBalances.Click
        Dim MnuItem = TryCast(sender, RibbonButton)
        If MnuItem.Id = "Mnu_TCAATPro_ClosingLedgerBalance" Then
            TCAAT_Pro_SelectState = True
        End If

        Try
            TallyCrush()

            If CrushTally = "Yes" Then Exit Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Dim Workversion As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                If Workversion.Contains("\") Or Workversion.Contains("/") Then
                Else
                    Dim Wk_Versionname As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & System.Environment.UserName & "\TemporaryFiles\" & Wk_Versionname & ".xlsx", FileFormat:=Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbook)
                End If

            Catch ex As Exception

            End Try
            Dim Frm_Bank As New Frm_TallyTrialBalance
            Frm_Bank.ShowDialog()
            ' After the form closes, Exit Sub returns at once. The flag reset, the alert restore
            ' and the usage call below therefore run only when CrushTally is "Yes" or something
            ' earlier throws.
            Exit Sub
        Catch ex As Exception
        End Try
        TCAAT_Pro_SelectState = False
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Try
            Task.Run(Function() GlobalFunctions.Add_MixPanel("Trial Balance - " & Mnu_TCAAT_ClosingLedgerBalances.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Accounting.Label))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Mnu_tCAAT_TrialBalanceTranasaction_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_GroupWise.Click
        ' Any answer other than Yes returns before TallyCrush, the save or the usage call runs.
        If MessageBox.Show("Do you want to import ""Trial Balance with Group wise Transaction details"" from Tally? ", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) <> DialogResult.Yes Then Exit Sub
        Try

            TallyCrush()

            If CrushTally = "Yes" Then Exit Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim Workversion As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                If Workversion.Contains("\") Or Workversion.Contains("/") Then
                Else
                    Dim Wk_Versionname As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & System.Environment.UserName & "\TemporaryFiles\" & Wk_Versionname & ".xlsx", FileFormat:=Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbook)
                End If

            Catch ex As Exception

            End Try

            ' Screen updating is off while Load_Records fills the data. It is turned back on both
            ' inside the Try and after it, so an exception still restores it.
            Globals.ThisAddIn.Application.ScreenUpdating = False

            Dim Trial As New Frm_TrialOpTrans
            ' TransType is set before Load_Records is called.
            Trial.TransType = "Group"
            Trial.Load_Records()
            ' The form is never shown here. An empty grid leads to Close, and any rows lead to
            ' Dispose.
            If Trial.Dgv_TrailBalance.Rows.Count = 0 Then
                Trial.Close()
            Else
                Trial.Dispose()
            End If

            Globals.ThisAddIn.Application.ScreenUpdating = True
        Catch ex As Exception
        End Try
        ' This repeats the restore from inside the Try so that it also covers the paths where an
        ' exception was swallowed or Exit Try was taken.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Try
            Task.Run(Function() GlobalFunctions.Add_MixPanel("Trial Balance - " & Mnu_TCAAT_GroupWise.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Accounting.Label))
        Catch ex As Exception
        End Try
    End Sub

End Class
