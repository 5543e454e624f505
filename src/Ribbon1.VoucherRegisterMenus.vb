' Six ribbon menu handlers open one shared register dialog, Frm_ContraRegisters, each set up for a
' different voucher type: Contra, Credit Note, Debit Note, Journal, Payment or Receipt. Each
' handler follows the same order. It sets a selection flag from the clicked button's Id and calls
' TallyCrush, stopping early when CrushTally is "Yes". It then saves a never-saved active workbook
' to a per-user temporary folder, sets RegisterNameAsPerSelection and RegisterShtName, and shows
' the dialog modally. Afterwards the flags are cleared, Excel's ScreenUpdating and DisplayAlerts
' are switched on, and a background Add_MixPanel call is started with the menu and group labels.
Imports Microsoft.Office.Tools.Ribbon
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' The clicked button's Id picks at most one of three flags; an Id matching none of them sets
    ''' no flag, and the register still opens.
    ''' </summary>
    Private Sub Mnu_Reg_Contra_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_OtherContra.Click
        Dim button As RibbonButton = TryCast(sender, RibbonButton)
        If button.Id = "Mnu_Reg_Contra_TCP" Then
            TCAAT_Pro_SelectState = True
        ElseIf button.Id = "Mnu_Reg_Contra_GSTCAAT" Then
            GSTCAAT_SelectState = True
        ElseIf button.Id = "Mnu_TA_ContraRegisters" Then
            TCAAT_Audit_SelectState = True
        End If


        ' Everything from TallyCrush to the dialog sits in one Try whose Catch is empty, so a
        ' failure anywhere here skips the rest of the block and falls through to the cleanup below
        ' without any message to the user.
        Try

            TallyCrush()

            ' Exit Try jumps past the save and the dialog straight to the flag reset, so when
            ' CrushTally is "Yes" no register form is shown.
            If CrushTally = "Yes" Then Exit Try
            Try
                ' Alerts are turned off before SaveAs so Excel does not stop to prompt the user
                ' during the save; they are turned back on after the outer Try.
                With Globals.ThisAddIn.Application
                    .DisplayAlerts = False
                End With
                Dim FullFileName As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                Dim count As Integer
                ' InStr returns 0 when there is no backslash or forward slash. A workbook that has never been saved
                ' has a FullName with no folder, such as "Book1", so only that case reaches the
                ' save below. A saved workbook jumps to skip and keeps its own file.
                count = InStr(FullFileName, "\") + InStr(FullFileName, "/")
                If count <> 0 Then GoTo skip
                ' The name is built from the workbook name, the current date and
                ' time to the millisecond. For example, "Book1" on 5 Jan 2024 at 10:42:05.317 gives
                ' "Book1_20240105_104205_317", saved as "Book1_20240105_104205_317.xlsx".
                Dim TempName As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                ' SaveAs gives the workbook a real path in the current Windows user's own
                ' TemporaryFiles folder; because TempName carries milliseconds, two clicks within
                ' the same second still get different names. If the save throws, the inner Catch
                ' swallows it and the register still opens.
                Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs(("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName.ToString & "\TemporaryFiles\" & TempName & ".xlsx"),
                         Excel.XlFileFormat.xlOpenXMLWorkbook)


skip:

            Catch ex As Exception

            End Try

            ' The register name, the sheet name and the form title are the only things that differ
            ' between the six handlers; all of them use the same dialog class.
            RegisterNameAsPerSelection = "Contra Vouchers"
            RegisterShtName = "Contra"
            Dim frm As New Frm_ContraRegisters
            frm.Text = "Contra Registers"
            ' ShowDialog blocks until the user closes the form, so the flag reset below runs only
            ' after the register window is gone.
            frm.ShowDialog()
        Catch ex As Exception
        End Try

        ' The reset runs on every path, whether the dialog closed, TallyCrush stopped early or an
        ' exception was swallowed, so the next click starts with all three flags False.
        TCAAT_Pro_SelectState = False
        GSTCAAT_SelectState = False
        TCAAT_Audit_SelectState = False
        ' ScreenUpdating is forced on even though this handler never turns it off, so Excel's
        ' display is on after the click whatever state it was left in.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        Try
            ' Task.Run starts Add_MixPanel on a thread-pool thread and the task is not awaited, so
            ' the click returns at once. The Try covers only starting the task; an exception
            ' inside Add_MixPanel stays in the returned task. A menu label of "Contra" makes the
            ' first argument "Others - Contra".
            Task.Run(Function() GlobalFunctions.Add_MixPanel("Others - " & Mnu_TCAAT_OtherContra.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Reports.Label))
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Same flow as the Contra handler, but only two button Ids are checked, so this handler never
    ''' sets TCAAT_Audit_SelectState.
    ''' </summary>
    Private Sub Mnu_Reg_CreditNote_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_OtherCreditNote.Click
        Dim button As RibbonButton = TryCast(sender, RibbonButton)
        If button.Id = "Mnu_Reg_CreditNote_TCP" Then
            TCAAT_Pro_SelectState = True
        ElseIf button.Id = "Mnu_Reg_CreditNote_GSTCAAT" Then
            GSTCAAT_SelectState = True
        End If

        Try

            TallyCrush()

            ' When CrushTally is "Yes", Exit Try skips both the temporary save and the Credit Note
            ' dialog.
            If CrushTally = "Yes" Then Exit Try
            Try
                With Globals.ThisAddIn.Application
                    .DisplayAlerts = False
                End With
                Dim FullFileName As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                Dim count As Integer
                count = InStr(FullFileName, "\") + InStr(FullFileName, "/")
                If count <> 0 Then GoTo skip
                ' For an unsaved "Book2" and a user named "auditor", the file lands in that user's
                ' TemporaryFiles folder as "Book2_" plus the timestamp plus ".xlsx".
                Dim TempName As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs(("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName.ToString & "\TemporaryFiles\" & TempName & ".xlsx"),
                         Excel.XlFileFormat.xlOpenXMLWorkbook)
skip:

            Catch ex As Exception

            End Try

            ' These values are set only after the save attempt, so a failed save leaves them
            ' untouched and the dialog still gets "Credit Note Vouchers" and "CrNote".
            RegisterNameAsPerSelection = "Credit Note Vouchers"
            RegisterShtName = "CrNote"
            Dim frm As New Frm_ContraRegisters
            frm.Text = "Credit Note Registers"
            frm.ShowDialog()

        Catch ex As Exception
        End Try

        ' Only the two flags this handler can set are cleared; TCAAT_Audit_SelectState is left as
        ' it was.
        TCAAT_Pro_SelectState = False
        GSTCAAT_SelectState = False


        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        Try
            ' The Credit Note menu label is sent instead; as above, the task is not awaited.
            Task.Run(Function() GlobalFunctions.Add_MixPanel("Others - " & Mnu_TCAAT_OtherCreditNote.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Reports.Label))
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Debit Note version of the same flow, with two button Ids and two flags, like the Credit Note
    ''' handler.
    ''' </summary>
    Private Sub Mnu_Reg_DebitNote_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_OtherDebitNote.Click

        Dim button As RibbonButton = TryCast(sender, RibbonButton)
        If button.Id = "Mnu_Reg_DebitNote_TCP" Then
            TCAAT_Pro_SelectState = True
        ElseIf button.Id = "Mnu_Reg_DebitNote_GSTCAAT" Then
            GSTCAAT_SelectState = True
        End If

        Try

            TallyCrush()

            ' A "Yes" here means neither the save nor the Debit Note dialog runs, but the flags
            ' and Excel settings below are still reset.
            If CrushTally = "Yes" Then Exit Try

            Try
                With Globals.ThisAddIn.Application
                    .DisplayAlerts = False
                End With
                Dim FullFileName As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                Dim count As Integer
                count = InStr(FullFileName, "\") + InStr(FullFileName, "/")
                ' A saved workbook's FullName contains a folder separator, so the count is
                ' positive and the temporary save is skipped.
                If count <> 0 Then GoTo skip
                Dim TempName As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs(("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName.ToString & "\TemporaryFiles\" & TempName & ".xlsx"),
                         Excel.XlFileFormat.xlOpenXMLWorkbook)
skip:

            Catch ex As Exception

            End Try

            ' The dialog receives "Debit Note Vouchers" and sheet name "DrNote", and is titled
            ' "Debit Note Registers".
            RegisterNameAsPerSelection = "Debit Note Vouchers"
            RegisterShtName = "DrNote"
            Dim frm As New Frm_ContraRegisters
            frm.Text = "Debit Note Registers"
            frm.ShowDialog()
        Catch ex As Exception
        End Try

        ' Cleared after the dialog closes; TCAAT_Audit_SelectState is not touched because no Id
        ' here sets it.
        TCAAT_Pro_SelectState = False
        GSTCAAT_SelectState = False

        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        Try
            Task.Run(Function() GlobalFunctions.Add_MixPanel("Others - " & Mnu_TCAAT_OtherDebitNote.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Reports.Label))
        Catch ex As Exception

        End Try



    End Sub
    ''' <summary>
    ''' Journal checks three Ids like the Contra handler, so the Mnu_TA_JournalRegisters Id sets
    ''' TCAAT_Audit_SelectState, and all three flags are reset afterwards.
    ''' </summary>
    Private Sub Mnu_Reg_Journal_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_OtherJournal.Click

        Dim button As RibbonButton = TryCast(sender, RibbonButton)
        If button.Id = "Mnu_Reg_Journal_TCP" Then
            TCAAT_Pro_SelectState = True
        ElseIf button.Id = "Mnu_Reg_Journal_GSTCAAT" Then
            GSTCAAT_SelectState = True
        ElseIf button.Id = "Mnu_TA_JournalRegisters" Then
            TCAAT_Audit_SelectState = True
        End If

        Try

            TallyCrush()

            ' Returning early here still reaches the reset of all three flags below.
            If CrushTally = "Yes" Then Exit Try

            Try
                With Globals.ThisAddIn.Application
                    .DisplayAlerts = False
                End With
                Dim FullFileName As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                Dim count As Integer
                count = InStr(FullFileName, "\") + InStr(FullFileName, "/")
                If count <> 0 Then GoTo skip
                Dim TempName As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs(("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName.ToString & "\TemporaryFiles\" & TempName & ".xlsx"),
                         Excel.XlFileFormat.xlOpenXMLWorkbook)
skip:


            Catch ex As Exception

            End Try
            ' Journal uses the sheet name "Jrnl" with the shared dialog.
            RegisterNameAsPerSelection = "Journal Vouchers"
            RegisterShtName = "Jrnl"
            Dim frm As New Frm_ContraRegisters
            frm.Text = "Journal Registers"
            frm.ShowDialog()
        Catch ex As Exception
        End Try

        ' All three flags are cleared, matching the three Ids checked at the top.
        TCAAT_Pro_SelectState = False
        GSTCAAT_SelectState = False
        TCAAT_Audit_SelectState = False
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        Try
            Task.Run(Function() GlobalFunctions.Add_MixPanel("Others - " & Mnu_TCAAT_OtherJournal.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Reports.Label))
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Payment handler with the same three-Id, three-flag shape as Contra and Journal.
    ''' </summary>
    Private Sub Mnu_Reg_Payment_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_OtherPayment.Click

        Dim button As RibbonButton = TryCast(sender, RibbonButton)
        If button.Id = "Mnu_Reg_Payment_TCP" Then
            TCAAT_Pro_SelectState = True
        ElseIf button.Id = "Mnu_Reg_Payment_GSTCAAT" Then
            GSTCAAT_SelectState = True
        ElseIf button.Id = "Mnu_TA_PaymentRegisters" Then
            TCAAT_Audit_SelectState = True
        End If

        Try

            TallyCrush()

            ' When CrushTally is "Yes", the Payment dialog is not shown.
            If CrushTally = "Yes" Then Exit Try

            Try
                With Globals.ThisAddIn.Application
                    .DisplayAlerts = False
                End With
                Dim FullFileName As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                Dim count As Integer
                count = InStr(FullFileName, "\") + InStr(FullFileName, "/")
                If count <> 0 Then GoTo skip
                Dim TempName As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs(("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName.ToString & "\TemporaryFiles\" & TempName & ".xlsx"),
                         Excel.XlFileFormat.xlOpenXMLWorkbook)
skip:

            Catch ex As Exception

            End Try

            ' The dialog receives "Payment Vouchers" and sheet name "Pymt".
            RegisterNameAsPerSelection = "Payment Vouchers"
            RegisterShtName = "Pymt"
            Dim frm As New Frm_ContraRegisters
            frm.Text = "Payment Registers"
            frm.ShowDialog()

        Catch ex As Exception
        End Try

        ' All three flags are reset whether or not the dialog opened.
        TCAAT_Pro_SelectState = False
        GSTCAAT_SelectState = False
        TCAAT_Audit_SelectState = False
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        Try
            Task.Run(Function() GlobalFunctions.Add_MixPanel("Others - " & Mnu_TCAAT_OtherPayment.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Reports.Label))
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Receipt handler with the same three-Id shape; Mnu_TA_ReceiptRegisters sets
    ''' TCAAT_Audit_SelectState.
    ''' </summary>
    Private Sub Mnu_Reg_Receipt_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_OtherReceipt.Click

        Dim button As RibbonButton = TryCast(sender, RibbonButton)
        If button.Id = "Mnu_Reg_Receipt_TCP" Then
            TCAAT_Pro_SelectState = True
        ElseIf button.Id = "Mnu_Reg_Receipt_GSTCAAT" Then
            GSTCAAT_SelectState = True
        ElseIf button.Id = "Mnu_TA_ReceiptRegisters" Then
            TCAAT_Audit_SelectState = True
        End If

        Try

            TallyCrush()

            ' A "Yes" skips the save and the Receipt dialog but not the cleanup.
            If CrushTally = "Yes" Then Exit Try

            Try
                With Globals.ThisAddIn.Application
                    .DisplayAlerts = False
                End With
                Dim FullFileName As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                Dim count As Integer
                count = InStr(FullFileName, "\") + InStr(FullFileName, "/")
                If count <> 0 Then GoTo skip
                Dim TempName As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs(("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName.ToString & "\TemporaryFiles\" & TempName & ".xlsx"),
                         Excel.XlFileFormat.xlOpenXMLWorkbook)
skip:

            Catch ex As Exception

            End Try

            ' The dialog receives "Receipt Vouchers" and sheet name "Rcpt".
            RegisterNameAsPerSelection = "Receipt Vouchers"
            RegisterShtName = "Rcpt"
            Dim frm As New Frm_ContraRegisters
            frm.Text = "Receipt Registers"
            frm.ShowDialog()

        Catch ex As Exception
        End Try

        ' All three flags are cleared so a later click on another register starts clean.
        TCAAT_Pro_SelectState = False
        GSTCAAT_SelectState = False
        TCAAT_Audit_SelectState = False
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        Try
            ' Started without waiting, so the click handler finishes before the call completes.
            Task.Run(Function() GlobalFunctions.Add_MixPanel("Others - " & Mnu_TCAAT_OtherReceipt.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Reports.Label))
        Catch ex As Exception

        End Try

    End Sub
End Class
