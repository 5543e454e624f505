' Click handlers for Office command-bar buttons, each of which opens one modal Windows Forms
' dialog for an accounting master query, a multi-company trial balance or an inventory report.
' Most handlers first call GlobalVariable1.TallyCrush and open their form only when CrushTally is
' then not "Yes". The handlers for the ledger list, ledger groups, revenue ledgers and expense
' ledgers skip that check. Every handler ends by setting Excel's ScreenUpdating and DisplayAlerts
' to True. All handlers except the voucher-type one wrap their work in Try, so that reset also
' runs after an exception. Some Catch blocks show the exception message and others drop it
' silently.
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Windows.Forms
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Interop.Excel
Imports T_CAAT.Frm_BondNSD
Imports WINCER_Tab




Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    ''' <summary>
    ''' Switches screen updating off while the multi-company trial balance dialog is open. If the
    ''' check or the dialog throws, the True assignment inside the Else branch is skipped, and only
    ''' the lines after End Try restore it.
    ''' </summary>
    Private Sub Acc_Trial_Bal_For_Multi_Company_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Acc_Trial_Bal_For_Multi_Company.Click
        Try
            GlobalVariable1.TallyCrush()
            ' The Then branch is empty, so when CrushTally reads "Yes" after TallyCrush has run,
            ' the button does nothing beyond resetting the Excel flags. Any other value opens the
            ' form.
            If GlobalVariable1.CrushTally = "Yes" Then
            Else
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Dim TBSGroupWise As New Frm_MultipleCompanyTB
                TBSGroupWise.ShowDialog()
                ' ShowDialog blocks until the modal form closes, so Dispose runs only after the
                ' user has finished with it.
                TBSGroupWise.Dispose()
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        ' These run after the Try block, so screen updating and alerts are switched back on even
        ' when the check or the dialog throws. The Catch shows the exception's message to the
        ' user.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub


    ''' <summary>
    ''' There is no TallyCrush check here, so the ledger list opens whatever CrushTally holds. An
    ''' exception from the form is reported in a message box.
    ''' </summary>
    Private Sub Acc_Qry_Master_ListOfLedger_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Acc_Qry_Master_ListOfLedger.Click
        Try
            Dim ListOfLedger As New Frm_Ledgers
            ListOfLedger.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        ' These run whether the form closed normally or threw, so Excel is left with screen
        ' updating and alerts on.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' This handler has no Try block. An exception from TallyCrush or from the voucher-type form
    ''' leaves the handler before the ScreenUpdating and DisplayAlerts reset below.
    ''' </summary>
    Private Sub Acc_Qry_Master_VoucherTypes_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Acc_Qry_Master_VoucherTypes.Click
        GlobalVariable1.TallyCrush()
        If GlobalVariable1.CrushTally = "Yes" Then
        Else
            Dim VType As New Frm_VoucherType
            VType.ShowDialog()
        End If

        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' The ledger-group button opens Frm_VoucherGroup with no TallyCrush check. Any exception is
    ''' caught and dropped without a message.
    ''' </summary>
    Private Sub Acc_Qry_Master_LedgerGroup_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Acc_Qry_Master_LedgerGroup.Click
        Try
            Dim LGroup As New Frm_VoucherGroup
            LGroup.ShowDialog()
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' This follows the same guarded pattern as the voucher-type handler, but inside Try. A failure
    ''' is swallowed silently and the flags are still reset.
    ''' </summary>
    Private Sub Acc_Qry_Master_Grup_Config_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Acc_Qry_Master_Grup_Config.Click
        Try
            GlobalVariable1.TallyCrush()
            If GlobalVariable1.CrushTally = "Yes" Then
            Else
                Dim GConfig As New Frm_GroupConfig
                GConfig.ShowDialog()
            End If
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Revenue ledgers open with no TallyCrush check, and any exception is discarded.
    ''' </summary>
    Private Sub Acc_Qry_Master_RevenueLedgers_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Acc_Qry_Master_RevenueLedgers.Click
        Try
            Dim RevenueLedger As New Frm_RevenueLedgers
            RevenueLedger.ShowDialog()
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' This is guarded by CrushTally: the specific revenue ledger form opens only when the value
    ''' after TallyCrush is not "Yes". Errors produce no message.
    ''' </summary>
    Private Sub Acc_Qry_Master_SpecificRevenueLedger_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Acc_Qry_Master_SpecificRevenueLedger.Click
        Try
            GlobalVariable1.TallyCrush()
            If GlobalVariable1.CrushTally = "Yes" Then
            Else
                Dim RevenueLedger As New Frm_SpecificRevenueLedgers
                RevenueLedger.ShowDialog()
            End If
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Expense ledgers, like revenue ledgers, open unconditionally, and exceptions are ignored.
    ''' </summary>
    Private Sub Acc_Qry_Master_ExpenseLedgers_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Acc_Qry_Master_ExpenseLedgers.Click
        Try
            Dim ExpenseLedger As New Frm_ExpenseLedgers
            ExpenseLedger.ShowDialog()
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' This is guarded the same way as the specific revenue handler, with a silent Catch.
    ''' </summary>
    Private Sub Acc_Qry_Master_SpacificExpenceLedger_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Acc_Qry_Master_SpacificExpenceLedger.Click
        Try
            GlobalVariable1.TallyCrush()
            If GlobalVariable1.CrushTally = "Yes" Then
            Else
                Dim SExpenceLedger As New Frm_Specific_Expense_Ledgers
                SExpenceLedger.ShowDialog()
            End If
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' The specific-ledgers form opens only when CrushTally is not "Yes" after TallyCrush.
    ''' Exceptions are swallowed.
    ''' </summary>
    Private Sub Acc_Qry_Master_Specific_Ledgers_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Acc_Qry_Master_Specific_Ledgers.Click
        Try
            GlobalVariable1.TallyCrush()
            If GlobalVariable1.CrushTally = "Yes" Then
            Else
                Dim special As New Frm_SpecificLedgers
                special.ShowDialog()
            End If
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' The GST-related ledgers form is gated by the same CrushTally check and has the same silent
    ''' Catch.
    ''' </summary>
    Private Sub Acc_Qry_Master_GSTRelatedLedgers_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Acc_Qry_Master_GSTRelatedLedgers.Click
        Try
            GlobalVariable1.TallyCrush()
            If GlobalVariable1.CrushTally = "Yes" Then
            Else
                Dim GstRelated As New Frm_GSTRelatedLedgers
                GstRelated.ShowDialog()
            End If
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' The inventory voucher export is gated by CrushTally. Unlike the stock summary handler below,
    ''' it shows the exception message to the user.
    ''' </summary>
    Private Sub Inven_Transactions_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Inven_Transactions.Click

        Try
            GlobalVariable1.TallyCrush()
            If GlobalVariable1.CrushTally = "Yes" Then
            Else
                Dim Transaction As New Frm_ExportInventoriesVouchersFromTally
                Transaction.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' The stock summary form opens only when CrushTally is not "Yes". Failures are caught without
    ''' a message, and the Excel flags are reset afterwards.
    ''' </summary>
    Private Sub Inven_StockSummary_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Inven_StockSummary.Click
        Try
            GlobalVariable1.TallyCrush()
            If GlobalVariable1.CrushTally = "Yes" Then
            Else
                Dim StockSummary As New Frm_StockSummaryItemwiseGroup
                StockSummary.ShowDialog()
            End If
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

End Class
