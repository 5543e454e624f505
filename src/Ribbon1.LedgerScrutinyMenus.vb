' Six ribbon click handlers each open one modal analysis form against the active Excel workbook,
' and all follow the same sequence. Each may raise a shared selection flag (TCAAT_Pro_SelectState
' or TCAAT_Audit_SelectState) based on the clicked button's Id. Some first ask the user to confirm
' a long run. Each then calls TallyCrush and stops if CrushTally is "Yes"; otherwise a workbook
' that has never been saved is saved as an .xlsx in a per-user temporary folder before the form
' opens. After the form closes, the flags are cleared, screen updating and alerts are turned back
' on, and a usage event is queued in the background through GlobalFunctions.Add_MixPanel.
Imports System.Security.AccessControl
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Management
Imports System.Threading
Imports System.Net.Http
Imports System.IO
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports Newtonsoft.Json
Imports System.Linq
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports System.Threading.Tasks
Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' Handles the contra-balance button; which flag is raised depends on the sender's Id, and if
    ''' the Id matches neither string below, no flag is set but the form still opens.
    ''' </summary>
    Private Sub Mnu_tCAAT_Document_Scrutiny_Ldg_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_ContraBalance.Click

        ' The Id read below sits outside any Try, so the handler relies on sender being a
        ' RibbonButton, since TryCast yields Nothing for any other type.
        Dim TCAAT1_Click As RibbonButton = TryCast(sender, RibbonButton)
        If TCAAT1_Click.Id = "Mnu_TCP_LedgerScrutiny" Then
            TCAAT_Pro_SelectState = True
        ElseIf TCAAT1_Click.Id = "Mnu_TA_ContraBalances" Then
            TCAAT_Audit_SelectState = True
        End If
        Try
            TallyCrush()
            ' Exit Try jumps past the save and the form to the cleanup after End Try, so the flags
            ' are still cleared and alerts restored when the Tally check says to stop.
            If CrushTally = "Yes" Then Exit Try
            Try
                ' Alerts are turned off so SaveAs shows no prompt; they stay off until the restore
                ' after the outer Try, even if SaveAs fails.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim validate_path As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                ' An unsaved workbook's FullName is just its name, such as "Book1", with no folder
                ' separator, so only that case reaches Else; once saved below, the workbook has a
                ' path and later clicks of any of these handlers skip the save.
                If validate_path.Contains("\") Or validate_path.Contains("/") Then 'Checking if the file is saved already (or)does it have any path of its own
                Else
                    ' The date and time are appended. For example, "Book1" saved on 5 Jan 2024 at
                    ' 10:07:05.042 becomes "Book1_20240105_100705_042.xlsx".
                    Dim fname As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff") 'If it is not then saving it with date & time to show it is unsaved.
                    ' The target folder includes the current Windows user name; any SaveAs error
                    ' is swallowed by the inner Catch, and the form still opens with the workbook
                    ' unsaved.
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & fname + ".xlsx", XlFileFormat.xlOpenXMLWorkbook, CreateBackup:=False)
                End If
            Catch ex As Exception
            End Try
            ' ShowDialog is modal, so the handler waits here and the selection flags stay set for
            ' as long as the form is open.
            Dim obj As New Frm_Assurance_MasterInfo
            obj.ShowDialog()
        Catch ex As Exception
        End Try
        ' Both flags are cleared whichever one was raised, so the next click starts from False.
        TCAAT_Pro_SelectState = False
        TCAAT_Audit_SelectState = False
        ' These lines run on every path out of the Try: a normal close, the Tally stop, or a
        ' swallowed exception.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        '' Mix Panel 
        Try
            ' Task.Run is not awaited, so the click returns at once; the surrounding Catch sees
            ' only errors from starting the task, not errors inside Add_MixPanel. The event name
            ' is "Audit - " followed by the button label.
            System.Threading.Tasks.Task.Run(Function() GlobalFunctions.Add_MixPanel("Audit - " & Mnu_TCAAT_ContraBalance.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Analyse.Label))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only the Audit flag is used here; it is set when the sender's Id is
    ''' "Mnu_TA_CashTransactions" and cleared on both exits.
    ''' </summary>
    Private Sub Mnu_LS_CashBankTrans_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_CashTransactions.Click

        Dim TCAAT1_Click As RibbonButton = TryCast(sender, RibbonButton)
        If TCAAT1_Click.Id = "Mnu_TA_CashTransactions" Then
            TCAAT_Audit_SelectState = True
        End If

        ' With YesNo buttons only Yes or No can come back; Yes falls through to the work below,
        ' while No clears the flag and leaves before TallyCrush or any save runs.
        Dim res = MessageBox.Show("This function will take time depending on No. of transactions, Do you want continue." + vbNewLine + " Click ""Yes"" to continue." + vbNewLine + " Click ""No"" to exit.", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If res = DialogResult.Yes Then
        ElseIf res = DialogResult.No Then
            ' The flag may already have been raised above, so it is cleared before leaving;
            ' otherwise it would stay set for later clicks.
            TCAAT_Audit_SelectState = False
            Exit Sub
        End If

        Try
            TallyCrush()
            ' A "Yes" in CrushTally skips both the save and Frm_Audit_CashBankTrans, but the
            ' cleanup below still runs.
            If CrushTally = "Yes" Then Exit Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim validate_path As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                If validate_path.Contains("\") Or validate_path.Contains("/") Then 'Checking if the file is saved already (or)does it have any path of its own
                Else
                    ' The fff part adds milliseconds, so two saves of the same workbook name
                    ' within one second still get different file names.
                    Dim fname As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff") 'If it is not then saving it with date & time to show it is unsaved.
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & fname + ".xlsx", XlFileFormat.xlOpenXMLWorkbook, CreateBackup:=False)
                End If
            Catch ex As Exception
            End Try
            ' Frm_Audit_CashBankTrans opens even when the save above failed, because that error
            ' was caught by the inner Try.
            Dim obj As New Frm_Audit_CashBankTrans
            obj.ShowDialog()
        Catch ex As Exception
        End Try
        TCAAT_Audit_SelectState = False
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        '' Mix Panel 
        Try
            ' Logged as "Audit - " plus this button's label, together with the export group and
            ' analyse menu labels.
            System.Threading.Tasks.Task.Run(Function() GlobalFunctions.Add_MixPanel("Audit - " & Mnu_TCAAT_CashTransactions.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Analyse.Label))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Confirmation and flag handling match the cash-transactions handler, except that the prompt
    ''' title here is "T-CAAT" rather than "eCAAT".
    ''' </summary>
    Private Sub Mnu_LedgerScrutiny2_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_Compliances.Click

        Dim TCAAT1_Click As RibbonButton = TryCast(sender, RibbonButton)
        If TCAAT1_Click.Id = "Mnu_TA_Compliances" Then
            TCAAT_Audit_SelectState = True
        End If

        Dim res = MessageBox.Show("This function will take time depending on No. of transactions, Do you want continue." + vbNewLine + " Click ""Yes"" to continue." + vbNewLine + " Click ""No"" to exit.", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If res = DialogResult.Yes Then
        ElseIf res = DialogResult.No Then
            ' No leaves before TallyCrush, after clearing the flag raised above.
            TCAAT_Audit_SelectState = False
            Exit Sub
        End If

        Try
            TallyCrush()
            If CrushTally = "Yes" Then Exit Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim validate_path As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                If validate_path.Contains("\") Or validate_path.Contains("/") Then 'Checking if the file is saved already (or)does it have any path of its own
                Else
                    Dim fname As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff") 'If it is not then saving it with date & time to show it is unsaved.
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & fname + ".xlsx", XlFileFormat.xlOpenXMLWorkbook, CreateBackup:=False)
                End If
            Catch ex As Exception
            End Try
            ' Frm_Audit_Compliances is shown only if TallyCrush left CrushTally at something other
            ' than "Yes".
            Dim obj As New Frm_Audit_Compliances
            obj.ShowDialog()
        Catch ex As Exception
        End Try
        TCAAT_Audit_SelectState = False
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        '' Mix Panel 
        Try
            ' The event name joins "Audit" and the label with no separator, so a label
            ' "Compliances" gives "AuditCompliances", unlike the "Audit - " form used by the other
            ' handlers.
            System.Threading.Tasks.Task.Run(Function() GlobalFunctions.Add_MixPanel("Audit" & Mnu_TCAAT_Compliances.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Analyse.Label))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the cash and compliance handlers, there is no confirmation prompt; the flow goes
    ''' straight to the Tally check after the flag is set.
    ''' </summary>
    Private Sub Mnu_LS_Exceptions_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_Exceptions.Click

        Dim TCAAT1_Click As RibbonButton = TryCast(sender, RibbonButton)
        If TCAAT1_Click.Id = "Mnu_TA_Exceptions" Then
            TCAAT_Audit_SelectState = True
        End If
        Try
            TallyCrush()
            If CrushTally = "Yes" Then Exit Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim validate_path As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                If validate_path.Contains("\") Or validate_path.Contains("/") Then 'Checking if the file is saved already (or)does it have any path of its own
                Else
                    Dim fname As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff") 'If it is not then saving it with date & time to show it is unsaved.
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & fname + ".xlsx", XlFileFormat.xlOpenXMLWorkbook, CreateBackup:=False)
                End If
            Catch ex As Exception
            End Try
            ' Frm_Audit_Exceptions opens modally, and the Audit flag stays raised until it closes.
            Dim obj As New Frm_Audit_Exceptions
            obj.ShowDialog()
        Catch ex As Exception
        End Try
        TCAAT_Audit_SelectState = False
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        '' Mix Panel 
        Try
            ' Uses the same unseparated "Audit" prefix as the compliances handler.
            System.Threading.Tasks.Task.Run(Function() GlobalFunctions.Add_MixPanel("Audit" & Mnu_TCAAT_Exceptions.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Analyse.Label))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Also has no prompt; the Audit flag is set when the sender's Id is "Mnu_TA_MIS".
    ''' </summary>
    Private Sub Mnu_LS_MIS_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_MISDetails.Click

        Dim TCAAT1_Click As RibbonButton = TryCast(sender, RibbonButton)
        If TCAAT1_Click.Id = "Mnu_TA_MIS" Then
            TCAAT_Audit_SelectState = True
        End If
        Try
            TallyCrush()
            If CrushTally = "Yes" Then Exit Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim validate_path As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                If validate_path.Contains("\") Or validate_path.Contains("/") Then 'Checking if the file is saved already (or)does it have any path of its own
                Else
                    Dim fname As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff") 'If it is not then saving it with date & time to show it is unsaved.
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & fname + ".xlsx", XlFileFormat.xlOpenXMLWorkbook, CreateBackup:=False)
                End If
            Catch ex As Exception
            End Try
            ' The MIS details form runs modally; the flag and disabled alerts remain in effect
            ' until it closes.
            Dim obj As New Frm_Audit_MISDetails
            obj.ShowDialog()
        Catch ex As Exception
        End Try
        TCAAT_Audit_SelectState = False
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        '' Mix Panel 
        Try
            ' Logged with the "Audit - " prefix and this button's label.
            System.Threading.Tasks.Task.Run(Function() GlobalFunctions.Add_MixPanel("Audit - " & Mnu_TCAAT_MISDetails.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Analyse.Label))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Here the prompt comes before the sender is cast, so answering No leaves without touching any
    ''' flag.
    ''' </summary>
    Private Sub Mnu_LedgerScrutiny3_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_LedgerScrutiny3.Click
        Dim res = MessageBox.Show("This function will take time depending on No. of transactions, Do you want continue." + vbNewLine + " Click ""Yes"" to continue." + vbNewLine + " Click ""No"" to exit.", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If res = DialogResult.Yes Then
        ElseIf res = DialogResult.No Then
            Exit Sub
        End If

        ' Only TCAAT_Pro_SelectState is used in this handler, and it is set only when the sender's
        ' Id passes this test.
        Dim TCAAT1_Click As RibbonButton = TryCast(sender, RibbonButton)
        If TCAAT1_Click.Id = "" Then
            TCAAT_Pro_SelectState = True
        End If

        Try
            TallyCrush()
            If CrushTally = "Yes" Then Exit Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim validate_path As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                If validate_path.Contains("\") Or validate_path.Contains("/") Then 'Checking if the file is saved already (or)does it have any path of its own
                Else
                    Dim fname As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff") 'If it is not then saving it with date & time to show it is unsaved.
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & fname + ".xlsx", XlFileFormat.xlOpenXMLWorkbook, CreateBackup:=False)
                End If
            Catch ex As Exception
            End Try
            ' Frm_LedgerScrutiny_3 is reached only after the Tally check and the optional save, as
            ' in the other handlers.
            Dim obj As New Frm_LedgerScrutiny_3
            obj.ShowDialog()
        Catch ex As Exception
        End Try
        ' Only the Pro flag is cleared here, because this handler never raises the Audit flag.
        TCAAT_Pro_SelectState = False
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        '' Mix Panel 
        Try
            ' Logged under "Audit - " with this button's label, even though this handler sets the
            ' Pro flag rather than the Audit flag.
            System.Threading.Tasks.Task.Run(Function() GlobalFunctions.Add_MixPanel("Audit - " & Mnu_LedgerScrutiny3.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Analyse.Label))
        Catch ex As Exception
        End Try
    End Sub

End Class
