' Click handlers for the add-in's GST and final-accounts command bar buttons, most of which open a
' modal form or run an import method on a new form instance. Seventeen of the handlers first call
' GlobalVariable1.TallyCrush and then read GlobalVariable1.CrushTally, going on only when that
' value is not "Yes", so this pair is a shared gate in front of the forms. The three import
' handlers ask for Yes/No confirmation before they reach the gate. Most handlers end by switching
' Excel's DisplayAlerts and ScreenUpdating back on. The balance sheet and profit and loss handlers
' share one form class and tell it which report to build through GlobalVariable1.BSPnLStatus.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports System.Net.Http
Imports System.Web
Imports System.Security.Cryptography
Imports Newtonsoft
Imports System.Net.Mail
Imports System.Data.OleDb
Imports Microsoft.Office.Tools.Excel
Imports System.Data.SqlClient

Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    ''' <summary>
    ''' Opens the basic sales register form behind the Tally gate; the Ctrl and CancelDefault
    ''' arguments of the CommandBarButton click event are not used.
    ''' </summary>
    Private Sub GST_Trans_Sales_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles GST_Trans_Sales.Click
        Try
            ' CrushTally is read right after TallyCrush returns. When it holds "Yes" the empty
            ' Then branch runs and no form is created; any other value, including an empty one,
            ' opens the form.
            GlobalVariable1.TallyCrush()
            If GlobalVariable1.CrushTally = "Yes" Then
            Else
                Dim GSTTransSales As New Frm_SalesReg_Basic
                ' ShowDialog is modal, so this handler does not reach the restore lines below
                ' until the user closes the form.
                GSTTransSales.ShowDialog()
            End If
        Catch ex As Exception
            ' Exceptions that reach this handler from the gate or from showing the form are
            ' reported in a T-CAAT error box with the exception text.
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' These lines sit after the Try block, so they run on both the normal path and the
        ' caught-exception path. Excel is left with alerts and screen redraws on, whatever state
        ' they were in before.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Opens the basic purchase register form behind the same gate and modal pattern as the sales
    ''' handler.
    ''' </summary>
    Private Sub GST_Trans_Purchases_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles GST_Trans_Purchases.Click
        Try
            GlobalVariable1.TallyCrush()
            If GlobalVariable1.CrushTally = "Yes" Then
            Else
                Dim GSTTransPurc As New Frm_PurcReg_Basic
                GSTTransPurc.ShowDialog()
            End If
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Asks for confirmation first. On No the handler returns at once, without running the gate or
    ''' touching DisplayAlerts and ScreenUpdating.
    ''' </summary>
    Private Sub GST_Trans_DutiesAndTaxes_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles GST_Trans_DutiesAndTaxes.Click
        If MessageBox.Show("Do you want to import ""Duties and Taxes details"" from Tally? ", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
            Try
                GlobalVariable1.TallyCrush()
                If GlobalVariable1.CrushTally = "Yes" Then
                Else
                    Dim GSTTransDutiesTaxes As New Frm_DutiesTaxes
                    ' Calls DutiesTaxes on a new form instance instead of ShowDialog, so this
                    ' handler never displays the form itself; what the user sees depends on that
                    ' method.
                    GSTTransDutiesTaxes.DutiesTaxes()
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            ' These restore lines are inside the confirmation If, so they run only after a Yes
            ' answer.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End If
    End Sub
    Private Sub GST_Trans_AllGSTransactions_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles GST_Trans_AllGSTransactions.Click
        Try
            GlobalVariable1.TallyCrush()
            If GlobalVariable1.CrushTally = "Yes" Then
            Else

            End If
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Opens the GSTR-1 document summary form modally behind the Tally gate.
    ''' </summary>
    Private Sub GST_Trans_GSTR1_Doc_Sumy_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles GST_Trans_GSTR1_Doc_Sumy.Click
        Try
            GlobalVariable1.TallyCrush()
            If GlobalVariable1.CrushTally = "Yes" Then
            Else
                Dim GSTTransGSTR1DocSumy As New Frm_GSTR1_Document_Summary
                GSTTransGSTR1DocSumy.ShowDialog()
            End If
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Opens the GSTR-2 HSN/SAC summary form modally behind the Tally gate.
    ''' </summary>
    Private Sub GST_Trans_GSTR2_HSNSAC_Sumr_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles GST_Trans_GSTR2_HSNSAC_Sumr.Click
        Try
            GlobalVariable1.TallyCrush()
            If GlobalVariable1.CrushTally = "Yes" Then
            Else
                Dim GSTTrans_GSTR2_HSNSAC_Sumr As New Frm_GSTR2_HSNSAC_Summary
                GSTTrans_GSTR2_HSNSAC_Sumr.ShowDialog()
            End If
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Follows the same confirm, gate and import order as the duties and taxes handler, but for
    ''' registration and configuration details.
    ''' </summary>
    Private Sub GST_Master_Regn_Config_Info_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles GST_Master_Regn_Config_Info.Click
        If MessageBox.Show("Do you want to import ""Regn/Config. Info"" from Tally? ", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
            Try
                GlobalVariable1.TallyCrush()
                If GlobalVariable1.CrushTally = "Yes" Then
                Else
                    Dim GSTRegn As New Frm_Regn_Config_Info
                    ' Regn_Config_Info runs on the new instance without ShowDialog being called
                    ' here.
                    GSTRegn.Regn_Config_Info()
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            ' Runs only when the user answered Yes, because it is inside the confirmation If.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End If
    End Sub
    ''' <summary>
    ''' Opens the GST rates master form modally behind the Tally gate.
    ''' </summary>
    Private Sub GST_Master_GSTRates_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles GST_Master_GSTRates.Click
        Try
            GlobalVariable1.TallyCrush()
            If GlobalVariable1.CrushTally = "Yes" Then
            Else
                Dim GSTRates_Master As New Frm_GSTRates1
                GSTRates_Master.ShowDialog()
            End If
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
    ''' <summary>
    ''' Confirms before importing party GSTIN details. A No answer skips the gate, the import and
    ''' the restore lines.
    ''' </summary>
    Private Sub GST_Master_Party_GSTIN_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles GST_Master_Party_GSTIN.Click
        If MessageBox.Show("Do you want to import ""Update Party GSTIN details"" from Tally? ", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
            Try
                GlobalVariable1.TallyCrush()
                If GlobalVariable1.CrushTally = "Yes" Then
                Else
                    Dim PartyGSTIN As New Frm_PartyGSTIN
                    ' The form class, its method and the local variable all carry the name
                    ' PartyGSTIN. The call goes to the method on the instance just created.
                    PartyGSTIN.PartyGSTIN()
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End If
    End Sub
    ''' <summary>
    ''' Opens the GST UQC form modally behind the Tally gate.
    ''' </summary>
    Private Sub GST_Master_GST_UQC_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles GST_Master_GST_UQC.Click
        Try
            GlobalVariable1.TallyCrush()
            If GlobalVariable1.CrushTally = "Yes" Then
            Else
                Dim UQC As New Frm_GSTUQC
                UQC.ShowDialog()
            End If
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Opens the GSTR-1 report form modally behind the Tally gate.
    ''' </summary>
    Private Sub GST_Reports_GSTR1_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles GST_Reports_GSTR1.Click
        Try
            GlobalVariable1.TallyCrush()
            If GlobalVariable1.CrushTally = "Yes" Then
            Else
                Dim Frm_GSTR11 As New Frm_GSTR1
                Frm_GSTR11.ShowDialog()
            End If
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
    ''' <summary>
    ''' Opens the GSTR-2 report form modally behind the Tally gate.
    ''' </summary>
    Private Sub GST_Reports_GSTR2_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles GST_Reports_GSTR2.Click
        Try
            GlobalVariable1.TallyCrush()
            If GlobalVariable1.CrushTally = "Yes" Then
            Else
                Dim Frm_GSTR22 As New Frm_GSTR2
                Frm_GSTR22.ShowDialog()
            End If
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
    ''' <summary>
    ''' Opens the GSTR-3B report form modally behind the Tally gate.
    ''' </summary>
    Private Sub GST_Reports_GSTR3B_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles GST_Reports_GSTR3B.Click
        Try
            GlobalVariable1.TallyCrush()
            If GlobalVariable1.CrushTally = "Yes" Then
            Else
                ' The local variable has the same name as its form class. From this declaration
                ' onward, Frm_GSTR3B inside this method refers to the instance.
                Dim Frm_GSTR3B As New Frm_GSTR3B
                Frm_GSTR3B.ShowDialog()
            End If
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
    ''' <summary>
    ''' Opens the eSugam report form modally behind the Tally gate.
    ''' </summary>
    Private Sub GST_Reports_GST_eSugam_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles GST_Reports_GST_eSugam.Click
        Try
            GlobalVariable1.TallyCrush()
            If GlobalVariable1.CrushTally = "Yes" Then
            Else
                Dim GST_eSugam As New Frm_GST_eSugam
                GST_eSugam.ShowDialog()
            End If
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
    Private Sub GST_Reports_GSTR2Matching_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles GST_Reports_GSTR2Matching.Click
        Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens the JSON-to-Excel form without calling TallyCrush or checking CrushTally, so it opens
    ''' whatever that flag holds.
    ''' </summary>
    Private Sub GST_Reports_Convert_JsonToExcel_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles GST_Reports_Convert_JsonToExcel.Click
        Try
            Dim jtoe As New Frm_JSON_Format
            jtoe.ShowDialog()
        Catch ex As Exception
            ' Exceptions that reach this handler are shown in a T-CAAT error box before the Excel
            ' settings are restored.
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    Private Sub GST_Reports_Convert_Excel2Json_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles GST_Reports_Convert_Excel2Json.Click
        Try
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    Private Sub GST_Reports_Convert_XML2Excel_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles GST_Reports_Convert_XML2Excel.Click
        Try
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' This handler and the profit and loss handler build the same Frm_TallyBalanceSheet class.
    ''' They differ only in the value written to BSPnLStatus beforehand.
    ''' </summary>
    Private Sub Reports_Final_Acs_Balanc_Sheet_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles Reports_Final_Acs_Balanc_Sheet.Click
        Try
            GlobalVariable1.TallyCrush()
            If GlobalVariable1.CrushTally = "Yes" Then
            Else
                ' Set before the form is constructed, so the value is already in place for both
                ' its constructor and its Load handling.
                GlobalVariable1.BSPnLStatus = "BalanceSheet"
                Dim Balance_Sheet As New Frm_TallyBalanceSheet
                Balance_Sheet.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Opens the shared balance sheet form in profit and loss mode behind the Tally gate.
    ''' </summary>
    Private Sub Reports_Final_Acs_Profit_Loss_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles Reports_Final_Acs_Profit_Loss.Click
        Try
            GlobalVariable1.TallyCrush()
            If GlobalVariable1.CrushTally = "Yes" Then
            Else
                ' "ProfitAndLoss" here and "BalanceSheet" in the sibling handler are the two
                ' values these handlers write into BSPnLStatus. The global keeps its last value
                ' after the form closes.
                GlobalVariable1.BSPnLStatus = "ProfitAndLoss"
                Dim Profit_Loss As New Frm_TallyBalanceSheet
                Profit_Loss.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Opens the receipts and payments form modally behind the Tally gate.
    ''' </summary>
    Private Sub Reports_Final_Acs_ReceiptsAndPayment_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles Reports_Final_Acs_ReceiptsAndPayment.Click
        Try
            GlobalVariable1.TallyCrush()
            If GlobalVariable1.CrushTally = "Yes" Then
            Else
                Dim Rec_Pay As New Frm_RecPay
                Rec_Pay.ShowDialog()
            End If
        Catch ex As Exception
        End Try
        ' Runs after the modal form closes or after an exception is caught, turning screen redraws
        ' and alerts back on.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
