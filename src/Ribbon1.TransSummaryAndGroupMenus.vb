' Handles the Tally export menu items on the ribbon: trial balance reports, the ledger list and
' the accounting group reports. Every handler follows the same path. Five of the seven handlers
' set a shared Pro or Audit selection flag when the clicked button's Id matches. Each handler then
' calls TallyCrush and stops if CrushTally is "Yes", and saves a never-saved active workbook under
' a timestamped name. After that it opens a form, then clears the flags, restores Excel's
' ScreenUpdating and DisplayAlerts, and posts an analytics event on a background task. The flags
' are set before the form opens and cleared only after it returns, except on the CrushTally exit.
Imports System.Deployment.Application
Imports System.Drawing
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Ribbon
Imports Newtonsoft.Json
Imports Mixpanel

Partial Public Class Ribbon1

    Inherits RibbonBase

#Region "Trial Balance - LedgerwiseTransaction"

    ''' <summary>
    ''' Imports the trial balance with ledger-wise transactions; it is the only handler that asks
    ''' the user to confirm first.
    ''' </summary>
    Private Sub Mnu_tCAAT_TbLedgerWiseTrans_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_LedgerWise.Click
        Dim SelectedMenu As RibbonButton = TryCast(sender, RibbonButton)
        ' The Pro flag is raised only for the Pro variant's Id; for any other Id it keeps whatever
        ' value it already had.
        If SelectedMenu.Id = "Mnu_TCAATPro_LedgerWise" Then
            TCAAT_Pro_SelectState = True
        End If

        Dim result = MessageBox.Show("Do you want to import ""Trial Balance with Ledger wise Transaction details"" from Tally? ", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        ' Any answer other than Yes undoes the flag and restores Excel's settings, since nothing
        ' else has run yet.
        If result <> DialogResult.Yes Then
            TCAAT_Pro_SelectState = False
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Exit Sub
        End If

        Try
            'Tally Status
            TallyCrush()
            ' Leaving here also skips the Excel resets at the end of the method and the
            ' analytics event.
            If CrushTally = "Yes" Then
                TCAAT_Pro_SelectState = False
                Exit Sub
            End If

            Dim obj_String_To_Date As New String_To_Anything

            Try
                ' Alerts stay off through the SaveAs below and the import, and are turned back on
                ' after the outer Try.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' A workbook that has never been saved has a bare name such as "Book1" as its
                ' FullName. A saved one holds a local path with "\" or a web address with "/", and
                ' is left untouched.
                Dim get_FullPath As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                If get_FullPath = Nothing Then
                    Exit Try
                ElseIf get_FullPath.Contains("\") Or get_FullPath.Contains("/") Then
                    Exit Try
                Else
                    ' The name gets the current date and time, down to the millisecond, appended.
                    ' For example, "Book1" on 5 March 2024 at 10:42:07.317 gives
                    ' "Book1_20240305_104207_317", saved as "Book1_20240305_104207_317.xlsx".
                    Dim newFileName As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    ' Saves the unsaved workbook into this user's TemporaryFiles folder, which
                    ' becomes its file from then on. Any failure here, such as a missing folder or
                    ' no active workbook, is swallowed by the empty Catch so the import still goes
                    ' ahead.
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & newFileName & ".xlsx")
                End If
            Catch ex As Exception
            End Try


            ' Screen updating is switched off only while Load_Records runs; the form is loaded
            ' directly rather than shown with ShowDialog.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Dim objLedgerWiseTrans As New Frm_TrialOpTrans()
            ' TransType is set before Load_Records so that the load sees "Ledger".
            objLedgerWiseTrans.TransType = "Ledger"
            objLedgerWiseTrans.Load_Records()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            ' When the grid is empty the form is closed; otherwise it is disposed.
            If objLedgerWiseTrans.Dgv_TrailBalance.Rows.Count = 0 Then
                objLedgerWiseTrans.Close()
            Else
                objLedgerWiseTrans.Dispose()
            End If
            Globals.ThisAddIn.Application.ScreenUpdating = True

        Catch ex As Exception
            ' Unlike the other handlers, this one reports errors to the user instead of swallowing
            ' them.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Reached after both success and error, but not after the CrushTally exit, which skips
        ' these resets.
        TCAAT_Pro_SelectState = False
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        Try
            ' Fire-and-forget: the task is never awaited, so the Catch only sees errors raised
            ' while starting it, not errors inside Add_MixPanel. The ribbon labels are read inside
            ' the lambda on the pool thread, and the event name is "Trial Balance - " plus the
            ' menu label.
            Dim NewTask As Task = Task.Run(Function() Add_MixPanel("Trial Balance - " & Mnu_TCAAT_LedgerWise.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Accounting.Label))
        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "Trial Balance - With Option"
    ''' <summary>
    ''' Opens the trial balance with options as a modal dialog, raising the Pro or the Audit flag
    ''' depending on which button was clicked.
    ''' </summary>
    Private Sub Mnu_tCAAT_TransWithOption_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_LedgersWithGroups.Click
        Dim SelectedMenu As RibbonButton = TryCast(sender, RibbonButton)
        If SelectedMenu.Id = "Mnu_TCAATPro_LedgersWithGroups" Then
            TCAAT_Pro_SelectState = True
        ElseIf SelectedMenu.Id = "Mnu_TA_LedgerWithGroups" Then
            TCAAT_Audit_SelectState = True
        End If
        Try
            'Tally Status
            TallyCrush()
            Dim obj_String_To_Date As New String_To_Anything
            ' Both flags are cleared because either one may have been set above; the Excel resets
            ' and analytics below are skipped.
            If CrushTally = "Yes" Then
                TCAAT_Pro_SelectState = False
                TCAAT_Audit_SelectState = False
                Exit Sub
            End If
            Try
                ' Alerts stay off for the SaveAs and the dialog, and are restored after the outer
                ' Try.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim get_FullPath As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                If get_FullPath = Nothing Then
                    Exit Try
                ElseIf get_FullPath.Contains("\") Or get_FullPath.Contains("/") Then
                    Exit Try
                Else
                    Dim newFileName As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & newFileName & ".xlsx")
                End If
            Catch ex As Exception
            End Try

            ' ShowDialog blocks until the user closes the form, so the flag resets below run only
            ' after the report work is done.
            Dim objTranwithOption As New Frm_TranwithOption()
            objTranwithOption.ShowDialog()
        Catch ex As Exception

        End Try
        ' Also reached when the form throws, because the Catch above is empty and errors are
        ' dropped silently.
        TCAAT_Pro_SelectState = False
        TCAAT_Audit_SelectState = False
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        Try
            ' Not awaited; only a failure to start the task is caught here.
            Dim NewTask As Task = Task.Run(Function() Add_MixPanel("Trial Balance - " & Mnu_TCAAT_LedgersWithGroups.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Accounting.Label))
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Trial Balance GroupItemwise"
    ''' <summary>
    ''' Opens the group/item-wise trial balance dialog and follows the same flow as the options
    ''' handler, with the Pro or Audit flag chosen by the button Id.
    ''' </summary>
    Private Sub Mnu_tCAAT_Document_TrialBalGrItem_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_PeriodWise.Click
        Dim SelectedMenu As RibbonButton = TryCast(sender, RibbonButton)
        If SelectedMenu.Id = "Mnu_TCAATPro_PeriodWise" Then
            TCAAT_Pro_SelectState = True
        ElseIf SelectedMenu.Id = "Mnu_TA_PeriodWise" Then
            TCAAT_Audit_SelectState = True
        End If

        Try
            'Tally Status
            TallyCrush()

            Dim obj_String_To_Date As New String_To_Anything
            ' An early exit clears both flags and leaves ScreenUpdating and DisplayAlerts as they
            ' were.
            If CrushTally = "Yes" Then
                TCAAT_Pro_SelectState = False
                TCAAT_Audit_SelectState = False
                Exit Sub
            End If

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Only a workbook with no path separator in its FullName, meaning one that was
                ' never saved, is copied to the temporary folder.
                Dim get_FullPath As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                If get_FullPath = Nothing Then
                    Exit Try
                ElseIf get_FullPath.Contains("\") Or get_FullPath.Contains("/") Then
                    Exit Try
                Else
                    Dim newFileName As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & newFileName & ".xlsx")
                End If
            Catch ex As Exception
            End Try
            ' Modal; everything below waits for this form to close.
            Dim objTBGIR As New Frm_TrialBalGroupItemwise()
            objTBGIR.ShowDialog()
        Catch ex As Exception

        End Try
        ' Both flags are reset whether the dialog succeeded or threw.
        TCAAT_Pro_SelectState = False
        TCAAT_Audit_SelectState = False
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        Try
            Dim NewTask As Task = Task.Run(Function() Add_MixPanel("Trial Balance - " & Mnu_TCAAT_PeriodWise.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Accounting.Label))
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Trial Balance - Multiple Companies"

    ''' <summary>
    ''' Opens the multiple-company trial balance dialog with screen updating switched off while it
    ''' is shown.
    ''' </summary>
    Private Sub Mnu_MultipleCompanyTB_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_MultipleCompanies.Click
        Dim SelectedMenu As RibbonButton = TryCast(sender, RibbonButton)
        If SelectedMenu.Id = "Mnu_TCAATPro_ForMultipleCompanies" Then
            TCAAT_Pro_SelectState = True
        ElseIf SelectedMenu.Id = "Mnu_TA_ForMultipleCompanies" Then
            TCAAT_Audit_SelectState = True
        End If

        Try

            'Tally Status
            TallyCrush()
            Dim obj_String_To_Date As New String_To_Anything
            ' Exits before any Excel setting is changed, so only the flags need undoing.
            If CrushTally = "Yes" Then
                TCAAT_Pro_SelectState = False
                TCAAT_Audit_SelectState = False
                Exit Sub
            End If
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim get_FullPath As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                If get_FullPath = Nothing Then
                    Exit Try
                ElseIf get_FullPath.Contains("\") Or get_FullPath.Contains("/") Then
                    Exit Try
                Else
                    Dim newFileName As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & newFileName & ".xlsx")

                End If
            Catch ex As Exception
            End Try


            ' Screen updating stays off for the whole modal session, not just for a load step.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Dim objMultipleCompanyTB As New Frm_MultipleCompanyTB()
            objMultipleCompanyTB.ShowDialog()
            ' If the dialog throws, this line is skipped, and screen updating is restored after
            ' the Try instead.
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Catch ex As Exception
        End Try
        ' Runs on both the success and the swallowed-error paths.
        TCAAT_Pro_SelectState = False
        TCAAT_Audit_SelectState = False
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        Try
            Dim NewTask As Task = Task.Run(Function() Add_MixPanel("Trial Balance - " & Mnu_TCAAT_MultipleCompanies.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Accounting.Label))
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "ListofLedgers"

    ''' <summary>
    ''' Opens the list of ledgers; only the Audit flag applies here, set when the Audit variant's Id
    ''' was clicked.
    ''' </summary>
    Private Sub Mnu_tCAAT_ListOfLedgers_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_ListOfLedgers.Click
        Dim SelectedMenu As RibbonButton = TryCast(sender, RibbonButton)
        If SelectedMenu.Id = "Mnu_TA_ListOfLedgers" Then
            TCAAT_Audit_SelectState = True
        End If
        Try
            'Tally Status
            TallyCrush()
            Dim obj_String_To_Date As New String_To_Anything
            ' Only the Audit flag can have been set, so only it is cleared before leaving.
            If CrushTally = "Yes" Then
                TCAAT_Audit_SelectState = False
                Exit Sub
            End If
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim get_FullPath As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                If get_FullPath = Nothing Then
                    Exit Try
                ElseIf get_FullPath.Contains("\") Or get_FullPath.Contains("/") Then
                    Exit Try
                Else
                    Dim newFileName As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    ' A failed save is ignored and the ledger dialog still opens.
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & newFileName & ".xlsx")
                End If
            Catch ex As Exception
            End Try

            Dim objLedger As New Frm_Ledgers()
            objLedger.ShowDialog()
        Catch ex As Exception
        End Try
        ' Cleared after the modal dialog returns or throws.
        TCAAT_Audit_SelectState = False
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        Try
            ' Unlike the trial balance handlers, the event name is the bare menu label, and it is
            ' filed under the Query Masters menu.
            Dim NewTask As Task = Task.Run(Function() Add_MixPanel(Mnu_TCAAT_ListOfLedgers.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_QueryMasters.Label))
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Accounting Group Wise"

    ''' <summary>
    ''' Opens the accounting groups dialog; no selection flag is involved, so the CrushTally exit
    ''' has nothing to undo.
    ''' </summary>
    Private Sub Mnu_tCAAT_AccountingGroups_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_LedgerGroups.Click
        Dim obj_String_To_Date As New String_To_Anything
        Try
            'Tally Status
            TallyCrush()
            ' The exit skips the Excel resets, but no Excel setting has been changed yet at this
            ' point.
            If CrushTally = "Yes" Then
                Exit Sub
            End If
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim get_FullPath As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                If get_FullPath = Nothing Then
                    Exit Try
                ElseIf get_FullPath.Contains("\") Or get_FullPath.Contains("/") Then
                    Exit Try
                Else
                    Dim newFileName As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & newFileName & ".xlsx")
                End If
            Catch ex As Exception
            End Try

            ' Any error from the dialog is swallowed by the empty Catch below.
            Dim objAccGroup As New Frm_VoucherGroup
            objAccGroup.ShowDialog()
        Catch ex As Exception
        End Try
        ' Restores the settings changed before the save, including after a swallowed error.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        Try
            ' Not awaited; filed under the Query Masters menu with the bare label.
            Dim NewTask As Task = Task.Run(Function() Add_MixPanel(Mnu_TCAAT_LedgerGroups.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_QueryMasters.Label))
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Accounting Group Summary"
    ''' <summary>
    ''' Opens the group configuration dialog through the same flow as the accounting groups handler,
    ''' with no selection flags.
    ''' </summary>
    Private Sub Mnu_tCAAT_Accounting_GrpSummary_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_GroupConfig.Click
        Dim obj_String_To_Date As New String_To_Anything
        Try
            'Tally Status
            TallyCrush()
            ' Stops before touching Excel settings or saving the workbook.
            If CrushTally = "Yes" Then
                Exit Sub
            End If
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim get_FullPath As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                If get_FullPath = Nothing Then
                    Exit Try
                ElseIf get_FullPath.Contains("\") Or get_FullPath.Contains("/") Then
                    Exit Try
                Else
                    Dim newFileName As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    ' Copies the unsaved workbook to the per-user temporary folder under a
                    ' timestamped name; errors are ignored.
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & newFileName & ".xlsx")
                End If
            Catch ex As Exception
            End Try

            Dim objglSummary As New Frm_GroupConfig
            objglSummary.ShowDialog()
        Catch ex As Exception
        End Try

        ' Runs after the dialog closes or throws, restoring what was turned off for the save.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        Try
            ' Analytics runs on the thread pool and is not awaited, so failures inside it are
            ' never seen here.
            Dim NewTask As Task = Task.Run(Function() Add_MixPanel(Mnu_TCAAT_GroupConfig.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_QueryMasters.Label))
        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
