' These are ribbon click handlers that open the statistics, validation and filter-and-extract
' dialogs. Each handler follows the same path. It reads the clicked button's Id to set one shared
' mode flag, then runs a precondition check and either stops or opens a modal form. Afterwards it
' clears the flags, turns ScreenUpdating and DisplayAlerts back on, and queues a usage log on a
' background task. The flags must be set before ShowDialog and stay set until it returns, because
' the forms run while they are set.
Imports System.Management
Imports excel = Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports ADODB
Imports Field = ADODB.Field
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports T_CAAT.XL
Imports System.Math


Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' Read only by the filter-and-extract handler, after column names are processed; the string
    ''' "True" ends that handler before any field check or form, while the flag reset and usage log
    ''' still run.
    ''' </summary>
    Dim CloseForm As String
    Private Sub Mnu_tCAAT_Document_UserStatistics_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_AllUsers.Click
        Dim eventSender As RibbonButton = TryCast(sender, RibbonButton)
        ' Only this Id sets a flag; any other Id opens the form with every mode flag left False.
        If eventSender.Id = "Mnu_TCP_User" Then
            TCAAT_Pro_SelectState = True
        End If

        Try
            TallyCrush()
            ' A "Yes" skips both the temporary save and the form, but the flag reset, the Excel
            ' settings restore and the usage log below still run.
            If CrushTally = "Yes" Then Exit Try
            Try
                ' Alerts are turned off so SaveAs cannot stop on an Excel prompt; the common code
                ' after the outer Try turns them back on.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim CrushFileName As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                ' A workbook that has never been saved has a FullName with no folder part, just
                ' its name such as "Book1". Only such workbooks are saved to the per-user
                ' TemporaryFiles folder; saved workbooks are left where they are.
                If (CrushFileName.Contains("\") Or CrushFileName.Contains("/")) = False Then
                    ' The file name adds the current date and time, down to the millisecond, to the
                    ' workbook name. For example, Book1 on 5 Jan 2024 at 15:42:31.317 becomes
                    ' "Book1_20240105154231317.xlsx".
                    Dim TString As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMddHHmmssfff")
                    ' If the save fails, for example because the folder does not exist, the inner
                    ' Catch swallows it and the form still opens.
                    CType(Globals.ThisAddIn.Application.ActiveWorkbook, Workbook).SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles" & "\" & TString & ".xlsx", XlFileFormat.xlOpenXMLWorkbook, CreateBackup:=False, AccessMode:=XlSaveAsAccessMode.xlNoChange)
                End If
            Catch ex As Exception

            End Try

            ' ShowDialog blocks until the user closes the form, so the mode flag set above stays
            ' True for the form's whole run.
            Dim FrmTCAATRSF As New Frm_UserStatistics
            FrmTCAATRSF.ShowDialog()
        Catch ex As Exception

        End Try
        ' This cleanup runs on every path through the Try, including the early exit and any
        ' swallowed exception.
        TCAAT_Pro_SelectState = False
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        Try
            ' The Try covers only the scheduling of the task. An exception thrown inside
            ' Add_MixPanel ends up on the returned Task, which is not awaited here.
            Task.Run(Function() Add_MixPanel("Statistics" & " - " & Mnu_TCAAT_AllUsers.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Analyse.Label))
        Catch ex As Exception

        End Try

    End Sub
    Private Sub Mnu_TCAAT_RSF_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles Mnu_TCAAT_RelativeSizeFactor.Click
        Dim eventSender As RibbonButton = TryCast(sender, RibbonButton)
        ' Two Ids map to two different flags, and both are cleared after the form closes.
        If eventSender.Id = "Mnu_TCP_RSF" Then
            TCAAT_Pro_SelectState = True
        ElseIf eventSender.Id = "Mnu_TA_RSF" Then
            TCAAT_Audit_SelectState = True
        End If

        Try
            TallyCrush()
            If CrushTally = "Yes" Then Exit Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim CrushFileName As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                If (CrushFileName.Contains("\") Or CrushFileName.Contains("/")) = False Then
                    Dim TString As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMddHHmmssfff")
                    CType(Globals.ThisAddIn.Application.ActiveWorkbook, Workbook).SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles" & "\" & TString & ".xlsx", XlFileFormat.xlOpenXMLWorkbook, CreateBackup:=False, AccessMode:=XlSaveAsAccessMode.xlNoChange)
                End If
            Catch ex As Exception

            End Try

            ' The steps before this match the user-statistics handler: the TallyCrush gate, then
            ' the save of a never-saved workbook.
            Dim FrmTCAATRSF As New Frm_TCAATRSF
            FrmTCAATRSF.ShowDialog()
        Catch ex As Exception

        End Try
        TCAAT_Pro_SelectState = False
        TCAAT_Audit_SelectState = False
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        Try
            Task.Run(Function() Add_MixPanel("Statistics" & " - " & Mnu_TCAAT_RelativeSizeFactor.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Analyse.Label))
        Catch ex As Exception

        End Try

    End Sub
    Private Sub Mnu_Repeated_Transactions_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles Mnu_Repeated_Transactions.Click
        Dim eventSender As RibbonButton = TryCast(sender, RibbonButton)
        ' Only this Id sets a flag; the gate, the temporary save and the cleanup are the same as
        ' in the user-statistics handler.
        If eventSender.Id = "Mnu_TCP_RepTrans" Then
            TCAAT_Pro_SelectState = True
        End If

        Try
            TallyCrush()
            If CrushTally = "Yes" Then Exit Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim CrushFileName As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                If (CrushFileName.Contains("\") Or CrushFileName.Contains("/")) = False Then
                    Dim TString As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMddHHmmssfff")
                    CType(Globals.ThisAddIn.Application.ActiveWorkbook, Workbook).SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles" & "\" & TString & ".xlsx", XlFileFormat.xlOpenXMLWorkbook, CreateBackup:=False, AccessMode:=XlSaveAsAccessMode.xlNoChange)
                End If
            Catch ex As Exception

            End Try

            Dim FrmRepTran As New Frm_RepeatedTrans
            FrmRepTran.ShowDialog()
        Catch ex As Exception

        End Try
        TCAAT_Pro_SelectState = False
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        Try
            Task.Run(Function() Add_MixPanel("Statistics" & " - " & Mnu_Repeated_Transactions.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Analyse.Label))
        Catch ex As Exception

        End Try

    End Sub
    Private Sub Mnu_tCAAT_Validate_Patterns_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles Mnu_TCAAT_ValidatePatterns.Click
        Dim eventSender As RibbonButton = TryCast(sender, RibbonButton)
        ' Four Ids each set a different flag, and an unmatched Id sets none. All four flags are
        ' cleared after the form closes.
        If eventSender.Id = "Mnu_TCP_ValPattern" Then
            TCAAT_Pro_SelectState = True
        ElseIf eventSender.Id = "Mnu_tCAAT_Validate_Patterns" Then
            TCAAT_SelectState = True
        ElseIf eventSender.Id = "Mnu_tCAAT_Validate_Patterns_ATE" Then
            AutoTCAAT_SelectState = True
        ElseIf eventSender.Id = "Mnu_TA_Patterns" Then
            TCAAT_Audit_SelectState = True
        End If

        Try
            LoadGlobalVariables()
            ' A CheckVal of 1 after loading means the handler stops. The progress bar started
            ' during loading is closed first so it does not stay on screen.
            If CheckVal = 1 Then
                EndProgressBar()
                Exit Try
            End If
            ' Resetting CheckVal to 0 here leaves the shared value cleared for the next handler
            ' that reads it.
            CheckVal = 0
            ' This validation needs character fields, so an empty gCFStr list stops the handler
            ' before the form opens.
            If gCFStr.Count = 0 Then
                System.Windows.Forms.MessageBox.Show("No Character Field Available.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Exit Try skips the form; the flag reset and the usage log at the end of this
                ' handler still run.
                Exit Try
            End If
            Dim frmValPan As New Frm_PANValidation
            frmValPan.ShowDialog()

        Catch ex As Exception
        End Try
        TCAAT_Pro_SelectState = False
        TCAAT_SelectState = False
        AutoTCAAT_SelectState = False
        TCAAT_Audit_SelectState = False
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

        Try
            Task.Run(Function() Add_MixPanel("Validate" & " - " & Mnu_TCAAT_ValidatePatterns.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Analyse.Label))
        Catch ex As Exception

        End Try

    End Sub
    Private Sub Mnu_tCAAT_ValidateGSTIN_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles Mnu_TCAAT_ValidateGSTIN.Click
        Dim eventSender As RibbonButton = TryCast(sender, RibbonButton)
        ' This handler has no Pro Id, so TCAAT_Pro_SelectState is neither set nor cleared here.
        If eventSender.Id = "Mnu_tCAAT_ValidateGSTIN" Then
            TCAAT_SelectState = True
        ElseIf eventSender.Id = "Mnu_tCAAT_ValidateGSTIN_ATE" Then
            AutoTCAAT_SelectState = True

        ElseIf eventSender.Id = "Mnu_TA_GSTIN" Then
            TCAAT_Audit_SelectState = True
        End If
        Try
            LoadGlobalVariables()
            If CheckVal = 1 Then
                EndProgressBar()
                Exit Try
            End If
            CheckVal = 0
            If gCFStr.Count = 0 Then
                System.Windows.Forms.MessageBox.Show("No Character Field Available.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Exit Try skips the form; the flag reset and the usage log at the end of this
                ' handler still run.
                Exit Try
            End If

            Dim frmGSTIN As New Frm_ValidateGSTIN
            frmGSTIN.ShowDialog()

        Catch ex As Exception
        End Try

        ' Only the three flags this handler can set are reset.
        TCAAT_SelectState = False
        AutoTCAAT_SelectState = False
        TCAAT_Audit_SelectState = False
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Try
            Task.Run(Function() Add_MixPanel("Validate" & " - " & Mnu_TCAAT_ValidateGSTIN.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Analyse.Label))
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Mnu_TCE_FilterAndExtract_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles Mnu_TCAAT_FilterAndExtract.Click
        Dim eventSender As RibbonButton = TryCast(sender, RibbonButton)
        ' This is the only handler that sets eCAAT_Pro_SelectState; all four flags are cleared
        ' after the form closes.
        If eventSender.Id = "Mnu_ECP_FilterAndExtract" Then
            eCAAT_Pro_SelectState = True
        ElseIf eventSender.Id = "Mnu_TCE_FilterAndExtract" Then
            TCAAT_SelectState = True
        ElseIf eventSender.Id = "Mnu_TCE_FilterAndExtract_ATE" Then
            AutoTCAAT_SelectState = True
        ElseIf eventSender.Id = "Mnu_TA_FilterAndExtract" Then
            TCAAT_Audit_SelectState = True
        End If

        Try

            ' The results of this check are read from File_StoredInOneDrive and
            ' Multiple_InstanceStatus. If the check throws, the Catch swallows it and the handler
            ' goes on to load fields.
            Verify_WhetherFileSavedInOneDrive()
            ' Both conditions end the handler before any fields are loaded, and without the usage
            ' log. The mode flags are cleared first.
            If File_StoredInOneDrive = "Yes" Or Multiple_InstanceStatus = "Yes" Then
                eCAAT_Pro_SelectState = False
                TCAAT_SelectState = False
                AutoTCAAT_SelectState = False
                TCAAT_Audit_SelectState = False
                Exit Sub
            End If

        Catch ex As Exception
        End Try


        Try
            ' GFName is set before the loading calls that follow run.
            GFName = "FilterAndExtract"
            LoadGlobalVariables()
            ' Column-name cleanup runs before the CloseForm and CheckVal checks, so it happens
            ' even when the handler then stops.
            RemovingSpecialCharctersFromColumnName()
            If CloseForm = "True" Then Exit Try
            If CheckVal = 1 Then
                EndProgressBar()
                Exit Try
            End If
            CheckVal = 0
            ' Unlike the validate handlers, this one closes the progress bar on the success path
            ' too, before either the message box or the form appears.
            EndProgressBar()
            ' This checks gCFAllFields, not gCFStr, so any field type is enough to open the form.
            If gCFAllFields.Count = 0 Then
                System.Windows.Forms.MessageBox.Show("No Field Available.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Try
            End If
            Dim FrmTCA As New Frm_FilterAndExtractVch
            FrmTCA.ShowDialog()

        Catch ex As Exception

        End Try

        eCAAT_Pro_SelectState = False
        TCAAT_SelectState = False
        AutoTCAAT_SelectState = False
        TCAAT_Audit_SelectState = False
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        Try
            ' The log category is "Validate" here too, with the filter-and-extract menu label as
            ' the item.
            Task.Run(Function() Add_MixPanel("Validate" & " - " & Mnu_TCAAT_FilterAndExtract.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Analyse.Label))
        Catch ex As Exception

        End Try

    End Sub
End Class
