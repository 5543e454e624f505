' Handles the Analyse menu clicks on the ribbon. Each handler sets a mode flag from the clicked
' button's Id, opens one modal analysis form, then clears the flag and logs the click in the
' background. The handlers that call TallyCrush first also save an unsaved active workbook as a
' timestamped .xlsx under the user's TemporaryFiles folder, with alerts off. The cross-tab and
' sparkline handlers instead call LoadGlobalVariables and stop when CheckVal is 1 or gCFNum is
' empty. The flags are shared state that stays set until the handler resets it after the form
' closes.
Imports System
Imports System.Reflection
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Security
Imports Microsoft.Office.Tools.Ribbon
Imports WINCER_Tab.CustomTabControl.FormRegionsAnimations
Imports WINCER_Tab.CustomTabControl.RadioDropDown
Imports WINCER_Tab.CustomTabControl

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' Asks for confirmation, runs TallyCrush, saves an unsaved workbook to the temp folder, then
    ''' shows Frm_DailyBreakup modally. The flags are cleared and alerts and screen updating are
    ''' turned back on whether the form ran, was skipped or threw.
    ''' </summary>
    Private Sub Mnu_TCE_DailyBreakups_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles Mnu_TCAAT_DailyBreakup.Click
        ' Only the Id decides the mode. If it matches neither string, no flag is set and the form
        ' opens with both flags as they were.
        Dim clickedButton As RibbonButton = TryCast(sender, RibbonButton)

        'Checks condition
        If clickedButton.Id = "Mnu_TCE_DailyBreakups" Then
            TCAAT_SelectState = True
        ElseIf clickedButton.Id = "Mnu_TA_DailyBreakup" Then
            TCAAT_Audit_SelectState = True
        End If

        Dim REP2 As Object
        ' Choosing No clears the flag set above and returns at once.
        REP2 = MessageBox.Show("This function will take time depending on No. of transactions, Do you want continue." & vbNewLine & " Click ""Yes"" to continue." & vbNewLine & " Click ""No"" to exit.", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        ' A Yes/No box returns only Yes or No, so one branch always runs. GoTo start jumps to the
        ' label just below, so Yes simply carries on.
        If REP2 = DialogResult.Yes Then
            GoTo start
        ElseIf REP2 = DialogResult.No Then
            TCAAT_SelectState = False
            TCAAT_Audit_SelectState = False
            Exit Sub
        End If
start:
        Try
            ' When TallyCrush leaves CrushTally as "Yes", Exit Try skips both the save and the
            ' form, but the resets after End Try still run.
            TallyCrush()

            'Checks condition
            If CrushTally = "Yes" Then
                Exit Try
            End If

            'Handles exceptions
            Try
                ' Alerts are turned off before SaveAs so Excel raises no prompt during the save.
                ' They are turned back on after the outer Try, even when this block exits early.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' A saved workbook's FullName is a path such as "C:\Data\Ledger.xlsx", which
                ' contains a separator. An unsaved one is just its name, such as "Book1", so only
                ' unsaved workbooks reach SaveAs.
                Dim fullPath As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                'Checks condition
                If fullPath.Contains("\") Or fullPath.Contains("/") Then
                    Exit Try
                End If

                ' Example: "Book1" on 5 Jan 2024 at 15:07:31.042 gives "Book1_20240105150731042".
                Dim tempFileName As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMddHHmmssfff")

                ' Builds C:\ProgramData\WINCER\T_CAAT\<login
                ' name>\TemporaryFiles\<tempFileName>.xlsx. If the folder is missing or the save
                ' fails, the empty Catch swallows the error and the form below is still shown.
                Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\WINCER\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & tempFileName & ".xlsx",
                        FileFormat:=XlFileFormat.xlOpenXMLWorkbook,
                        Password:=Missing.Value, WriteResPassword:=Missing.Value, ReadOnlyRecommended:=Missing.Value, CreateBackup:=False,
                        AccessMode:=XlSaveAsAccessMode.xlNoChange, ConflictResolution:=Missing.Value, AddToMru:=Missing.Value,
                        TextCodepage:=Missing.Value, TextVisualLayout:=Missing.Value, Local:=Missing.Value)
            Catch ex As Exception

            End Try
            ' ShowDialog blocks until the form closes, so the flag resets below happen only after
            ' the user has finished with the analysis.
            Dim frm As New Frm_DailyBreakup
            frm.ShowDialog()
        Catch ex As Exception
        End Try

        ' Both flags are cleared whichever one was set, so the next click starts with neither mode
        ' active.
        TCAAT_SelectState = False
        TCAAT_Audit_SelectState = False
        ' Set to True unconditionally, whatever state the form or an exception left behind.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        'MIX PANEL TRACKING

        Try
            ' Task.Run is not awaited, so the handler returns at once. An error inside
            ' Add_MixPanel never reaches this Catch, which only covers starting the task. The
            ' logged name is "Audit - " followed by the menu label.
            Dim taskAddRecord = Task.Run(Function() Add_MixPanel("Audit - " & Mnu_TCAAT_DailyBreakup.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Analyse.Label))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as daily breakup but without the confirmation prompt: TallyCrush, a temp save of
    ''' an unsaved workbook, then Frm_Assurance_VerifyTrans. Only TCAAT_Pro_SelectState is set and
    ''' cleared.
    ''' </summary>
    Private Sub Mnu_tCAAT_Document_Assurance_Verify_Trans_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles Mnu_tCAAT_Document_Assurance_Verify_Trans.Click
        Dim clickedButton As RibbonButton = TryCast(sender, RibbonButton)

        'Checks condition
        If clickedButton.Id = "Mnu_TCP_Exceptions" Then
            TCAAT_Pro_SelectState = True
        End If

        Try
            TallyCrush()

            'Checks condition
            If CrushTally = "Yes" Then
                Exit Try
            End If

            'Handles exceptions
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim fullPath As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                'Checks condition
                If fullPath.Contains("\") Or fullPath.Contains("/") Then
                    Exit Try
                End If

                ' The millisecond part of the stamp gives each click a distinct file name, so
                ' earlier temp copies in the folder are left in place.
                Dim tempFileName As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMddHHmmssfff")

                ' Same target folder as the other handlers. A failed save is ignored, and the form
                ' below still opens on the unsaved workbook.
                Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\WINCER\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & tempFileName & ".xlsx",
                        FileFormat:=XlFileFormat.xlOpenXMLWorkbook,
                        Password:=Missing.Value, WriteResPassword:=Missing.Value, ReadOnlyRecommended:=Missing.Value, CreateBackup:=False,
                        AccessMode:=XlSaveAsAccessMode.xlNoChange, ConflictResolution:=Missing.Value, AddToMru:=Missing.Value,
                        TextCodepage:=Missing.Value, TextVisualLayout:=Missing.Value, Local:=Missing.Value)
            Catch ex As Exception

            End Try
            Dim frm As New Frm_Assurance_VerifyTrans
            frm.ShowDialog()
        Catch ex As Exception
        End Try
        ' Reset after the modal form, and also when TallyCrush stopped the run or an exception was
        ' swallowed.
        TCAAT_Pro_SelectState = False
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        'MIX PANEL TRACKING

        Try
            ' Logged with the same group and menu labels as the other audit items; only the first
            ' part names this button.
            Dim taskAddRecord = Task.Run(Function() Add_MixPanel("Audit - " & Mnu_tCAAT_Document_Assurance_Verify_Trans.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Analyse.Label))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Confirms first, then follows the TallyCrush and temp-save steps before opening
    ''' Frm_AuditSummaries. Only TCAAT_Audit_SelectState is used here.
    ''' </summary>
    Private Sub Mnu_Audit_Summaries_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles Mnu_TCAAT_AuditSummaries.Click
        Dim clickedButton As RibbonButton = TryCast(sender, RibbonButton)

        'Checks condition
        If clickedButton.Id = "Mnu_TA_Summaries" Then
            TCAAT_Audit_SelectState = True
        End If

        Dim REP2 As Object
        ' The prompt title differs from the daily breakup prompt, but the flow is the same: No
        ' clears the flag and exits before TallyCrush runs.
        REP2 = MessageBox.Show("This function will take time depending on No. of transactions, Do you want continue." & vbNewLine & " Click ""Yes"" to continue." & vbNewLine & " Click ""No"" to exit.", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If REP2 = DialogResult.Yes Then
            GoTo start
        ElseIf REP2 = DialogResult.No Then
            TCAAT_Audit_SelectState = False
            Exit Sub
        End If
start:
        Try
            TallyCrush()

            'Checks condition
            If CrushTally = "Yes" Then
                Exit Try
            End If

            'Handles exceptions
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim fullPath As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                'Checks condition
                If fullPath.Contains("\") Or fullPath.Contains("/") Then
                    Exit Try
                End If

                Dim tempFileName As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMddHHmmssfff")

                Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\WINCER\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & tempFileName & ".xlsx",
                        FileFormat:=XlFileFormat.xlOpenXMLWorkbook,
                        Password:=Missing.Value, WriteResPassword:=Missing.Value, ReadOnlyRecommended:=Missing.Value, CreateBackup:=False,
                        AccessMode:=XlSaveAsAccessMode.xlNoChange, ConflictResolution:=Missing.Value, AddToMru:=Missing.Value,
                        TextCodepage:=Missing.Value, TextVisualLayout:=Missing.Value, Local:=Missing.Value)
            Catch ex As Exception

            End Try
            Dim frm As New Frm_AuditSummaries
            ' Opened even when the temp save was skipped or failed; only a "Yes" from TallyCrush
            ' or an exception before this line prevents it.
            frm.ShowDialog()
        Catch ex As Exception
        End Try

        TCAAT_Audit_SelectState = False
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        'MIX PANEL TRACKING

        Try
            Dim taskAddRecord = Task.Run(Function() Add_MixPanel("Audit - " & Mnu_TCAAT_AuditSummaries.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Analyse.Label))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs ratio analysis without a prompt. Either the Pro flag or the Audit flag can be set from
    ''' the Id, and both are cleared afterwards.
    ''' </summary>
    Private Sub Mnu_tCAAT_Document_RatioAnalysis_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles Mnu_TCAAT_Ratios.Click
        Dim clickedButton As RibbonButton = TryCast(sender, RibbonButton)

        'Checks condition
        If clickedButton.Id = "Mnu_TCP_Ratios" Then
            TCAAT_Pro_SelectState = True
        ElseIf clickedButton.Id = "Mnu_TA_Ratios" Then
            TCAAT_Audit_SelectState = True
        End If

        Try
            TallyCrush()

            'Checks condition
            If CrushTally = "Yes" Then
                Exit Try
            End If

            'Handles exceptions
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim fullPath As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                'Checks condition
                If fullPath.Contains("\") Or fullPath.Contains("/") Then
                    Exit Try
                End If

                Dim tempFileName As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMddHHmmssfff")

                ' Missing.Value leaves each optional SaveAs argument at Excel's default.
                ' CreateBackup is False, and xlNoChange keeps the workbook's access mode.
                Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\WINCER\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & tempFileName & ".xlsx",
                        FileFormat:=XlFileFormat.xlOpenXMLWorkbook,
                        Password:=Missing.Value, WriteResPassword:=Missing.Value, ReadOnlyRecommended:=Missing.Value, CreateBackup:=False,
                        AccessMode:=XlSaveAsAccessMode.xlNoChange, ConflictResolution:=Missing.Value, AddToMru:=Missing.Value,
                        TextCodepage:=Missing.Value, TextVisualLayout:=Missing.Value, Local:=Missing.Value)
            Catch ex As Exception

            End Try
            Dim frm As New Frm_RatioAnalysis
            frm.ShowDialog()
        Catch ex As Exception
        End Try
        TCAAT_Pro_SelectState = False
        TCAAT_Audit_SelectState = False
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        'MIX PANEL TRACKING

        Try
            Dim taskAddRecord = Task.Run(Function() Add_MixPanel("Audit - " & Mnu_TCAAT_Ratios.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Analyse.Label))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens Frm_TransposeSpecial after LoadGlobalVariables. Unlike the TallyCrush handlers, it
    ''' saves nothing and leaves DisplayAlerts and ScreenUpdating untouched.
    ''' </summary>
    Private Sub Mnu_TCAAT_CrossTab_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles Mnu_TCAAT_CrossTab.Click

        Dim clickedButton As RibbonButton = TryCast(sender, RibbonButton)

        'Checks condition
        If clickedButton.Id = "Mnu_TCAAT_CrossTab" Then
            TCAAT_SelectState = True
        ElseIf clickedButton.Id = "Mnu_TCAAT_CrossTab_ATE" Then
            AutoTCAAT_SelectState = True
        End If

        Try
            LoadGlobalVariables()
            'Checks condition
            If CheckVal = 1 Then
                ' When CheckVal is 1, the handler closes the progress bar and skips the form.
                EndProgressBar()
                Exit Try
            End If
            ' Reset to 0 only on the path that continues. When the handler exits above, the value
            ' 1 is left as it is.
            CheckVal = 0

            'Checks condition
            If gCFNum.Count = 0 Then
                ' Shown only when gCFNum has no entries; the form is then never created.
                MessageBox.Show("No Numeric Field available.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Exit Try keeps the flag resets and the usage log below.
                Exit Try
            End If

            Dim frm As New Frm_TransposeSpecial
            frm.ShowDialog()
        Catch ex As Exception
        End Try

        ' Cleared on every path through the Try, including the CheckVal exit and the empty gCFNum
        ' exit.
        TCAAT_SelectState = False
        AutoTCAAT_SelectState = False

        'MIX PANEL TRACKING

        Try
            Dim taskAddRecord = Task.Run(Function() Add_MixPanel("Audit - " & Mnu_TCAAT_CrossTab.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Analyse.Label))
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Same steps as cross-tab, but opens Frm_Sparklines and first sets TCAAT_TrendlineStatus.
    ''' </summary>
    Private Sub Mnu_TCAAT_Sparklines_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles Mnu_TCAAT_Sparklines.Click

        Dim clickedButton As RibbonButton = TryCast(sender, RibbonButton)

        'Checks condition
        If clickedButton.Id = "Mnu_TCAAT_Sparklines" Then
            TCAAT_SelectState = True
        ElseIf clickedButton.Id = "Mnu_TCAAT_Sparklines_ATE" Then
            AutoTCAAT_SelectState = True
        End If
        ' Set as the string "False", not a Boolean, before LoadGlobalVariables runs. Unlike the
        ' mode flags, it is not reset at the end of the handler.
        TCAAT_TrendlineStatus = "False"

        Try
            LoadGlobalVariables()
            'Checks condition
            If CheckVal = 1 Then
                ' Closes the progress bar before leaving, matching the cross-tab handler.
                EndProgressBar()
                Exit Try
            End If
            CheckVal = 0

            'Checks condition
            If gCFNum.Count = 0 Then
                MessageBox.Show("No Numeric Field available.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Like cross-tab, this exit still clears the mode flags and sends the usage log.
                Exit Try
            End If

            Dim frm As New Frm_Sparklines
            frm.ShowDialog()
        Catch ex As Exception
        End Try

        TCAAT_SelectState = False
        AutoTCAAT_SelectState = False

        'MIX PANEL TRACKING

        Try
            ' Fire-and-forget like the other handlers; the label is read when the task runs.
            Dim taskAddRecord = Task.Run(Function() Add_MixPanel("Audit - " & Mnu_TCAAT_Sparklines.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Analyse.Label))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs the TallyCrush and temp-save steps before opening Frm_Statistics, setting only
    ''' TCAAT_Pro_SelectState. It handles clicks on Mnu_TCAAT_AllVouchers.
    ''' </summary>
    Private Sub Mnu_tCAAT_Document_Statistics_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles Mnu_TCAAT_AllVouchers.Click
        Dim clickedButton As RibbonButton = TryCast(sender, RibbonButton)

        'Checks condition
        If clickedButton.Id = "Mnu_TCP_All" Then
            TCAAT_Pro_SelectState = True
        End If

        Try
            TallyCrush()

            'Checks condition
            If CrushTally = "Yes" Then
                Exit Try
            End If

            'Handles exceptions
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim fullPath As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                'Checks condition
                If fullPath.Contains("\") Or fullPath.Contains("/") Then
                    Exit Try
                End If

                Dim tempFileName As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMddHHmmssfff")

                ' Same path and options as the other temp saves; a saved workbook never gets here
                ' because of the separator check above.
                Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\WINCER\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & tempFileName & ".xlsx",
                        FileFormat:=XlFileFormat.xlOpenXMLWorkbook,
                        Password:=Missing.Value, WriteResPassword:=Missing.Value, ReadOnlyRecommended:=Missing.Value, CreateBackup:=False,
                        AccessMode:=XlSaveAsAccessMode.xlNoChange, ConflictResolution:=Missing.Value, AddToMru:=Missing.Value,
                        TextCodepage:=Missing.Value, TextVisualLayout:=Missing.Value, Local:=Missing.Value)
            Catch ex As Exception

            End Try
            Dim frm As New Frm_Statistics
            frm.ShowDialog()
        Catch ex As Exception
        End Try
        ' Reset after Frm_Statistics closes; ScreenUpdating and DisplayAlerts are forced back to
        ' True as in the other TallyCrush handlers.
        TCAAT_Pro_SelectState = False
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        'MIX PANEL TRACKING

        Try
            ' Logged under "Statistics - " instead of "Audit - ", with the same group and menu
            ' labels.
            Dim taskAddRecord = Task.Run(Function() Add_MixPanel("Statistics - " & Mnu_TCAAT_AllVouchers.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Analyse.Label))
        Catch ex As Exception
        End Try
    End Sub

End Class
