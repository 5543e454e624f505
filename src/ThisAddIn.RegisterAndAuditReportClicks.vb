' Wires menu buttons in the Excel add-in to the dialogs for sales, purchase, voucher-type and
' journal registers, the cross-tab and sparkline transforms, ratio analysis and the audit
' analyses. Most handlers follow one pattern: call TallyCrush, skip the dialog when CrushTally
' comes back as "Yes", otherwise open a new form modally, and finally turn Excel's ScreenUpdating
' and DisplayAlerts back on. A few handlers first set shared globals that travel with the click,
' such as ledger flags, register names and sheet names. The cross-tab and sparkline handlers
' instead validate the active sheet through LoadGlobalVariables, CheckVal and gCFNum.
Imports System
Imports System.Data.OleDb
Imports Microsoft.Office
Imports System.Runtime.InteropServices.Marshal
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Windows.Forms
Imports Newtonsoft.Json
Imports System.Net.Http
Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    ''' <summary>
    ''' Opens the ledger-voucher dialog for the sales register. The only difference from the
    ''' purchase-ledger handler, which opens the same form class, is that this one raises
    ''' TCAAT_SalesRegisterLedgers instead of TCAAT_PurchaseRegisterLedgers.
    ''' </summary>
    Private Sub Reports_Sales_Reg_Ledgers_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Reports_Sales_Reg_Ledgers.Click
        ' Raised before TallyCrush runs, so the flag is already "True" for everything that happens
        ' during the check and the dialog.
        TCAAT_SalesRegisterLedgers = "True"
        Try
            ' TallyCrush runs first and leaves its verdict in the shared CrushTally string. Only
            ' the exact value "Yes" stops the dialog; any other value, including an empty one,
            ' lets it open.
            TallyCrush()
            Select Case CrushTally
                Case "Yes"
                    ' Exit Try jumps straight past End Try to the flag reset and the Excel restore
                    ' lines, so skipping the dialog still clears the flag.
                    Exit Try
            End Select

            Dim log As New Frm_LedgerVoucherFinal
            ' ShowDialog blocks until the user closes the form, so the reset below cannot happen
            ' while the dialog is still using the flag.
            log.ShowDialog()
        Catch ex As Exception
            ' Any exception from the check or the form is caught here and not rethrown. Execution
            ' then falls through to the same reset and restore steps as a normal exit.
            TCAAT_SalesRegisterLedgers = "False"
        End Try
        ' Runs on all three paths (skip, normal close, caught exception), so the flag never stays
        ' "True" after the handler returns.
        TCAAT_SalesRegisterLedgers = "False"
' The label is the common exit for the handler. Turning screen updating and alerts back on here
' means a dialog that switched them off is undone however the Try block ended.
Last:   Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub
    ''' <summary>
    ''' Opens the all-orders sales register dialog after the same TallyCrush gate. The empty Catch
    ''' sends failures to the restore lines.
    ''' </summary>
    Private Sub Reports_SalesReg_AllOrders_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Reports_SalesReg_AllOrders.Click
        Try
            TallyCrush()
            Select Case CrushTally
                Case "Yes"
                    Exit Try
            End Select

            Dim log As New Frm_SalesRegisters_AllOrders
            log.ShowDialog()
        Catch ex As Exception

        End Try
Last:   Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Opens the basic voucher-wise sales register after the TallyCrush gate.
    ''' </summary>
    Private Sub Reports_Sales_Reg_Vouchers_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Reports_Sales_Reg_Vouchers.Click
        Try
            TallyCrush()
            Select Case CrushTally
                Case "Yes"
                    Exit Try
            End Select

            Dim log As New Frm_SalesReg_Basic
            log.ShowDialog()
        Catch ex As Exception

        End Try
Last:   Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Opens the sales register extract dialog, using the same gate and restore sequence as the
    ''' other register handlers.
    ''' </summary>
    Private Sub Reports_Sales_Reg_Extract_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Reports_Sales_Reg_Extract.Click
        Try
            TallyCrush()
            Select Case CrushTally
                Case "Yes"
                    Exit Try
            End Select

            Dim log As New Frm_SalesRegType2
            log.ShowDialog()
        Catch ex As Exception

        End Try
Last:   Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Opens the columnar sales register dialog.
    ''' </summary>
    Private Sub Reports_Sales_Reg_Columnr_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Reports_Sales_Reg_Columnr.Click
        Try
            TallyCrush()
            Select Case CrushTally
                Case "Yes"
                    Exit Try
            End Select

            Dim log As New Frm_SalesRegisters_Columnar
            log.ShowDialog()
        Catch ex As Exception

        End Try
Last:   Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Opens the purchase registers dialog. No shared globals are set, so the form gets nothing
    ''' from this click beyond its own construction.
    ''' </summary>
    Private Sub Reports_Purchase_Reg_Registers_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Reports_Purchase_Reg_Registers.Click
        Try
            TallyCrush()
            Select Case CrushTally
                Case "Yes"
                    Exit Try
            End Select

            Dim log As New Frm_PurchaseRegisters
            log.ShowDialog()
        Catch ex As Exception

        End Try

Last:   Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' This is the purchase counterpart of the sales-ledger handler. It opens the same
    ''' Frm_LedgerVoucherFinal class, but raises TCAAT_PurchaseRegisterLedgers for the length of the
    ''' call.
    ''' </summary>
    Private Sub Reports_Purchase_Reg_Ledgers_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Reports_Purchase_Reg_Ledgers.Click
        TCAAT_PurchaseRegisterLedgers = "True"
        Try
            TallyCrush()
            Select Case CrushTally
                Case "Yes"
                    Exit Try
            End Select

            Dim log As New Frm_LedgerVoucherFinal
            log.ShowDialog()
        Catch ex As Exception
            TCAAT_PurchaseRegisterLedgers = "False"
        End Try
        ' The flag is cleared on every exit path, mirroring the sales-ledger handler, so at most
        ' one of the two ledger flags is "True" when a ledger dialog is open from these handlers.
        TCAAT_PurchaseRegisterLedgers = "False"
Last:   Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub
    ''' <summary>
    ''' Opens the all-orders purchase register dialog.
    ''' </summary>
    Private Sub Reports_PurchaseReg_AllOrders_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Reports_PurchaseReg_AllOrders.Click
        Try
            TallyCrush()
            Select Case CrushTally
                Case "Yes"
                    Exit Try
            End Select

            Dim log As New Frm_PurchaseRegisters_AllOrders
            log.ShowDialog()
        Catch ex As Exception

        End Try
Last:   Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Opens the basic voucher-wise purchase register.
    ''' </summary>
    Private Sub Reports_Purchase_Reg_Voucher_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Reports_Purchase_Reg_Voucher.Click
        Try
            TallyCrush()
            Select Case CrushTally
                Case "Yes"
                    Exit Try
            End Select
            Dim log As New Frm_PurcReg_Basic
            log.ShowDialog()
        Catch ex As Exception

        End Try
Last:   Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub
    ''' <summary>
    ''' Opens the purchase register extract dialog.
    ''' </summary>
    Private Sub Reports_Purchase_reg_Extract_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Reports_Purchase_reg_Extract.Click
        Try
            TallyCrush()
            Select Case CrushTally
                Case "Yes"
                    Exit Try
            End Select
            Dim log As New Frm_PurchaseRegType2
            log.ShowDialog()
        Catch ex As Exception

        End Try
Last:   Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub
    ''' <summary>
    ''' Opens the columnar purchase register dialog.
    ''' </summary>
    Private Sub Reports_Purchase_Reg_Columnar_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Reports_Purchase_Reg_Columnar.Click
        Try
            TallyCrush()
            Select Case CrushTally
                Case "Yes"
                    Exit Try
            End Select
            Dim log As New Frm_PurchaseRegisters_Columnar
            log.ShowDialog()
        Catch ex As Exception

        End Try
Last:   Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Six voucher-type handlers share Frm_ContraRegisters: contra, credit note, debit note,
    ''' journal, payment and receipt. Each sets RegisterNameAsPerSelection, RegisterShtName and the
    ''' window title before showing the form. Example: the contra button stores "Contra Vouchers"
    ''' and "Contra" and titles the form "Contra Registers".
    ''' </summary>
    Private Sub Reports_OtherRegisters_Contra_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Reports_OtherRegisters_Contra.Click
        Try
            TallyCrush()
            Select Case CrushTally
                Case "Yes"
                    Exit Try
            End Select
            ' Both globals are assigned after the TallyCrush gate and before ShowDialog. If the
            ' gate skips the dialog, the values from the previous click stay in place. They are
            ' also not cleared afterwards, so they keep the last selection.
            RegisterNameAsPerSelection = "Contra Vouchers"
            RegisterShtName = "Contra"
            Dim log As New Frm_ContraRegisters
            ' The title is set on the instance before showing it. This caption is the only visible
            ' sign of which register the shared form was opened for.
            log.Text = "Contra Registers"
            log.ShowDialog()
        Catch ex As Exception

        End Try

Last:   Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Opens the shared register form for credit notes, with the name "Credit Note Vouchers" and
    ''' the sheet name "CrNote".
    ''' </summary>
    Private Sub Reports_OtherRegisters_CreditNote_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Reports_OtherRegisters_CreditNote.Click
        Try
            TallyCrush()
            Select Case CrushTally
                Case "Yes"
                    Exit Try
            End Select
            RegisterNameAsPerSelection = "Credit Note Vouchers"
            RegisterShtName = "CrNote"
            Dim log As New Frm_ContraRegisters
            log.Text = "Credit Note Registers"
            log.ShowDialog()
        Catch ex As Exception

        End Try

Last:   Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Opens the shared register form for debit notes, with the name "Debit Note Vouchers" and the
    ''' sheet name "DrNote".
    ''' </summary>
    Private Sub Reports_OtherRegisters_DebitNote_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Reports_OtherRegisters_DebitNote.Click
        Try
            TallyCrush()
            Select Case CrushTally
                Case "Yes"
                    Exit Try
            End Select
            RegisterNameAsPerSelection = "Debit Note Vouchers"
            RegisterShtName = "DrNote"
            Dim log As New Frm_ContraRegisters
            log.Text = "Debit Note Registers"
            log.ShowDialog()
        Catch ex As Exception

        End Try

Last:   Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Opens the shared register form for journal vouchers, with the sheet name "Jrnl". It is
    ''' separate from the journal register handlers further down, which open their own form classes.
    ''' </summary>
    Private Sub Reports_OtherRegisters_Journal_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Reports_OtherRegisters_Journal.Click
        Try
            TallyCrush()
            Select Case CrushTally
                Case "Yes"
                    Exit Try
            End Select
            RegisterNameAsPerSelection = "Journal Vouchers"
            RegisterShtName = "Jrnl"
            Dim log As New Frm_ContraRegisters
            log.Text = "Journal Registers"
            log.ShowDialog()
        Catch ex As Exception

        End Try

Last:   Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Opens the shared register form for payment vouchers, with the sheet name "Pymt".
    ''' </summary>
    Private Sub Reports_OtherRegisters_Payment_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Reports_OtherRegisters_Payment.Click
        Try
            TallyCrush()
            Select Case CrushTally
                Case "Yes"
                    Exit Try
            End Select
            RegisterNameAsPerSelection = "Payment Vouchers"
            RegisterShtName = "Pymt"
            Dim log As New Frm_ContraRegisters
            log.Text = "Payment Registers"
            log.ShowDialog()
        Catch ex As Exception

        End Try

Last:   Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Opens the shared register form for receipt vouchers, with the sheet name "Rcpt". Its Catch
    ''' is empty like the others, so errors fall through to the restore lines.
    ''' </summary>
    Private Sub Reports_OtherRegisters_Receipt_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Reports_OtherRegisters_Receipt.Click
        Try
            TallyCrush()
            Select Case CrushTally
                Case "Yes"
                    Exit Try
            End Select
            RegisterNameAsPerSelection = "Receipt Vouchers"
            RegisterShtName = "Rcpt"
            Dim log As New Frm_ContraRegisters
            log.Text = "Receipt Registers"
            log.ShowDialog()
        Catch ex As Exception
        End Try

Last:   Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Opens the basic journal register form after the TallyCrush gate.
    ''' </summary>
    Private Sub Reports_Journal_Reg_Vouchers_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Reports_Journal_Reg_Vouchers.Click
        Try
            TallyCrush()
            Select Case CrushTally
                Case "Yes"
                    Exit Try
            End Select
            Dim log As New Frm_JournalReg_Basic
            log.ShowDialog()
        Catch ex As Exception

        End Try
Last:   Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Opens the journal extract dialog.
    ''' </summary>
    Private Sub Reports_Journal_Reg_Extract_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Reports_Journal_Reg_Extract.Click
        Try
            TallyCrush()
            Select Case CrushTally
                Case "Yes"
                    Exit Try
            End Select
            Dim log As New Frm_JournalType1
            log.ShowDialog()
        Catch ex As Exception

        End Try
Last:   Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub
    ''' <summary>
    ''' Opens the columnar journal register dialog.
    ''' </summary>
    Private Sub Reports_Journal_Reg_Columnar_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Reports_Journal_Reg_Columnar.Click
        Try
            TallyCrush()
            Select Case CrushTally
                Case "Yes"
                    Exit Try
            End Select
            Dim log As New Frm_JournalRegisterColumnar
            log.ShowDialog()
        Catch ex As Exception

        End Try
Last:   Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub
    ''' <summary>
    ''' Does not call TallyCrush. It works on the active worksheet through LoadGlobalVariables. It
    ''' also has no Last block, so Excel's screen and alert settings are left as the dialog or the
    ''' validation leaves them.
    ''' </summary>
    Private Sub Reports_Journal_ForCrossTab_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Reports_Journal_ForCrossTab.Click
        Try
            ' LoadGlobalVariables must run before the checks below, because it is what fills
            ' CheckVal and gCFNum for the current sheet.
            LoadGlobalVariables()
            If CheckVal = 1 Then
                ' CheckVal = 1 marks a sheet name the code rejects. EndProgressBar is called
                ' before the message so any progress display is closed before the modal box
                ' appears.
                EndProgressBar()
                MessageBox.Show("Please rename Worksheet with valid name (without special characters).", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                ' Any other value is reset to 0, so a stale non-1 value does not carry into the
                ' next call.
                CheckVal = 0
            End If
            ' When gCFNum is empty there are no numeric columns to transpose, so the user is told
            ' why and the form is never built. Exit Sub inside Try leaves without running the
            ' Catch.
            If gCFNum.Count = 0 Then
                MessageBox.Show("No Numeric Field available.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Dim log As New Frm_TransposeSpecial
            log.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Validates the sheet the same way as the cross-tab handler and then opens the sparkline
    ''' dialog.
    ''' </summary>
    Private Sub Reports_Journal_ForSparkLine_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Reports_Journal_ForSparkLine.Click
        ' Reset to "False" on every click before validation, so a value left by a previous
        ' sparkline run does not carry over, even when validation stops early.
        TCAAT_TrendlineStatus = "False"
        Try
            LoadGlobalVariables()
            If CheckVal = 1 Then
                EndProgressBar()
                MessageBox.Show("Please rename Worksheet with valid name (without special characters).", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                CheckVal = 0
            End If
            ' Same numeric-field check as the cross-tab handler. Sparklines need at least one
            ' numeric column in gCFNum.
            If gCFNum.Count = 0 Then
                MessageBox.Show("No Numeric Field available.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Dim log As New Frm_Sparklines
            log.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Opens the ratio analysis form behind the TallyCrush gate.
    ''' </summary>
    Private Sub Reports_Ratios_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Reports_Ratios.Click
        Try
            TallyCrush()
            Select Case CrushTally
                Case "Yes"
                    Exit Try
            End Select
            Dim log As New Frm_RatioAnalysis

            log.ShowDialog()
        Catch ex As Exception

        End Try
Last:   Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Opens the master-info assurance form for ledger scrutiny.
    ''' </summary>
    Private Sub Analyse_Audit_Ledger_Scrytiny_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Analyse_Audit_Ledger_Scrytiny.Click
        Try
            TallyCrush()
            Select Case CrushTally
                Case "Yes"
                    Exit Try
            End Select

            Dim log As New Frm_Assurance_MasterInfo
            log.ShowDialog()
        Catch ex As Exception

        End Try
Last:   Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Opens the second ledger scrutiny form, using the same gate and restore steps.
    ''' </summary>
    Private Sub Analyse_Audit_Ledger_Scrytiny_2_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Analyse_Audit_Ledger_Scrytiny_2.Click
        Try
            TallyCrush()
            Select Case CrushTally
                Case "Yes"
                    Exit Try
            End Select
            Dim log As New Frm_LedgerScrutiny_2
            log.ShowDialog()
        Catch ex As Exception

        End Try
Last:   Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Asks for confirmation before the TallyCrush gate, because the summary run can be long.
    ''' </summary>
    Private Sub Analyse_Audit_Summaries_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Analyse_Audit_Summaries.Click
        Dim res
        ' res is untyped, so it holds the boxed DialogResult that MessageBox.Show returns. A
        ' Yes/No box can only produce Yes or No.
        res = MessageBox.Show("This function will take time depending on No. of transactions, Do you want continue." + vbCrLf + " Click ""Yes"" to continue." + vbCrLf + " Click ""No"" to exit.", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        Select Case res
            ' The Yes case is intentionally empty: it leaves the Select and continues into the Try
            ' block.
            Case Windows.Forms.DialogResult.Yes
            Case Windows.Forms.DialogResult.No
                ' Leaving here happens before the Last block, so declining makes no change to
                ' ScreenUpdating or DisplayAlerts.
                Exit Sub
        End Select
        Try
            TallyCrush()
            Select Case CrushTally
                Case "Yes"
                    Exit Try
            End Select

            Dim log As New Frm_AuditSummarise_Report
            log.ShowDialog()
        Catch ex As Exception

        End Try
' Reached after the gate skips, after the dialog closes, or after a caught exception. Screen
' updating and alerts are restored on each of these paths.
Last:   Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Exit Sub

    End Sub
    ''' <summary>
    ''' Same confirm-then-gate flow as the summaries handler, but it opens the compliances form.
    ''' </summary>
    Private Sub Analyse_Audit_Compliances_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Analyse_Audit_Compliances.Click
        Dim res
        res = MessageBox.Show("This function will take time depending on No. of transactions, Do you want continue." + vbCrLf + " Click ""Yes"" to continue." + vbCrLf + " Click ""No"" to exit.", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        Select Case res
            Case Windows.Forms.DialogResult.Yes
            Case Windows.Forms.DialogResult.No
                ' Answering No returns before TallyCrush is called, so CrushTally keeps whatever
                ' value it had.
                Exit Sub
        End Select
        Try
            TallyCrush()
            Select Case CrushTally
                Case "Yes"
                    Exit Try
            End Select

            Dim log As New Frm_Audit_Compliances
            log.ShowDialog()
        Catch ex As Exception

        End Try
Last:   Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Exit Sub
    End Sub

    ''' <summary>
    ''' Opens the audit exceptions form after the TallyCrush gate, with no confirmation prompt.
    ''' </summary>
    Private Sub Analyse_Audit_Exceptions_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Analyse_Audit_Exceptions.Click
        Try
            TallyCrush()
            Select Case CrushTally
                Case "Yes"
                    Exit Try
            End Select

            Dim log As New Frm_Audit_Exceptions
            log.ShowDialog()
        Catch ex As Exception

        End Try
Last:   Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Opens the same Frm_Assurance_MasterInfo class as the ledger scrutiny button. No global is
    ''' set first, so both clicks give the form identical starting state.
    ''' </summary>
    Private Sub Analyse_Audit_ContraBal_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Analyse_Audit_ContraBal.Click
        Try
            TallyCrush()
            Select Case CrushTally
                Case "Yes"
                    Exit Try
            End Select

            Dim log As New Frm_Assurance_MasterInfo
            log.ShowDialog()
        Catch ex As Exception

        End Try
Last:   Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Opens the cash and bank transactions audit form.
    ''' </summary>
    Private Sub Analyse_Audit_CashTrans_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Analyse_Audit_CashTrans.Click
        Try
            TallyCrush()
            Select Case CrushTally
                Case "Yes"
                    Exit Try
            End Select

            Dim log As New Frm_Audit_CashBankTrans
            log.ShowDialog()
        Catch ex As Exception

        End Try
Last:   Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Opens the MIS details audit form.
    ''' </summary>
    Private Sub Analyse_Audit_MISDetails_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Analyse_Audit_MISDetails.Click
        Try
            TallyCrush()
            Select Case CrushTally
                Case "Yes"
                    Exit Try
            End Select

            Dim log As New Frm_Audit_MISDetails
            log.ShowDialog()
        Catch ex As Exception

        End Try
Last:   Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Opens the daily breakup form. It follows the same gate, modal show and restore sequence as
    ''' the other audit handlers.
    ''' </summary>
    Private Sub Analyse_Audit_DailyBreakup_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Analyse_Audit_DailyBreakup.Click
        Try
            TallyCrush()
            Select Case CrushTally
                Case "Yes"
                    Exit Try
            End Select

            Dim log As New Frm_DailyBreakup
            log.ShowDialog()
        Catch ex As Exception

        End Try
Last:   Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

End Class
