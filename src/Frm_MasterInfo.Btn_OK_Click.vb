' Handles the OK button of a form where the user ticks which master-data reports to build in the
' Excel workbook. The handler first requires at least one report box to be ticked. It then probes
' the ODBC data source by opening an ADO connection and running one throwaway query; if either
' step fails it tells the user and returns with the form still open. Next it walks a fixed
' sequence of If blocks, one per ticked box, each calling its report routine(s), then HttpReplace,
' usually FreezeHeaderRow, and finally PRISAREX_PF.processThread.Close(). Afterwards it deletes
' the default Sheet1, optionally builds an index sheet, restores Excel's ScreenUpdating and
' DisplayAlerts, and closes the form.
Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Tools.Ribbon
Imports System.Net.Sockets
Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports System.Web.UI
Imports Microsoft.Office.Core
Imports System.Media
Imports ExcelDataReader
Imports Newtonsoft.Json

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The handler calls each ticked report in turn before the form closes, so the run takes longer
    ''' the more boxes are ticked.
    ''' </summary>
    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        ' Repainting and Excel prompts stay off for the run; every path that gets past the
        ' connection probe reaches the final restore lines at the end of the method.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Alerts are suppressed so that Excel confirmation dialogs, such as the one raised when a
        ' sheet is deleted, do not interrupt the run.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The outer Try catches only what escapes the nested handlers; any such exception skips
        ' all remaining reports, the Sheet1 deletion and the index sheet, and lands in the Catch
        ' that turns repainting back on.
        Try

            ' Guard: the report boxes are OR-ed together and the Then branch is empty, so only the
            ' Else branch has an effect, when none is ticked. Every box in this list has its own
            ' block further down, but the order here does not match the order in which reports are
            ' built. The index-sheet boxes are not in the list, so ticking only an index option
            ' still counts as nothing selected.
            If (Chk_Acc_Ledgers.Checked = True Or Chk_Acc_Groups.Checked = True Or Chk_Acc_Voucher.Checked = True _
                Or Chk_Acc_GroupSummary.Checked = True Or Chk_Acc_ExpenseLedgers.Checked = True Or Chk_RevenueLedgers.Checked = True _
                Or Chk_Inv_Godowns.Checked = True Or Chk_Inv_StackItems.Checked = True Or Chk_Inv_ItemMovementAnalysis.Checked = True _
                Or Chk_Inv_PriceList.Checked = True Or Chk_Inv_CategoryAnalysis.Checked = True _
                Or Chk_Inv_GrpSummary.Checked = True _
                Or Chk_Inv_StockGroupItem.Checked = True _
                Or Chk_Cost_CostBreakup.Checked = True Or Chk_Cost_LedgerCostBreakup.Checked = True Or Chk_Cost_CostCategory.Checked = True _
                Or Chk_Cost_CategorySum.Checked = True _
                Or Chk_Compli_ITClassification.Checked = True Or Chk_Compli_TDSRates.Checked = True _
                Or Chk_Payroll_Employee.Checked = True _
                Or Chk_Payroll_PayInfo.Checked = True Or Chk_Payroll_PTComputation.Checked = True Or Chk_GST_RelatedLedgers.Checked = True _
                Or Chk_GSTRates_DetailsRate.Checked = True Or Chk_GSTRates_DetailsGroup.Checked = True _
                Or Chk_GSTRates_SummaryRate.Checked = True Or Chk_GSTRates_SummaryGroup.Checked = True _
                Or Chk_GSTUQC_DetailsShowAll.Checked = True Or Chk_GSTUQC_DetailsShowUnmapped.Checked = True _
                Or Chk_GSTUQC_SummaryShowAll.Checked = True Or Chk_GSTUQC_SummaryShowUnmapped.Checked = True _
                Or Chk_GSTR1DocSummary.Checked = True Or Chk_GSTRHSNSummary.Checked = True _
                Or Chk_PartyGSTIN.Checked = True Or Chk_GSTR1_Details.Checked = True Or Chk_GSTR1_Summary.Checked = True _
                Or Chk_GSTR2.Checked = True Or Chk_GSTR3B_DetailsInReturnFormat.Checked = True _
                Or Chk_GSTR3B_DetailsInSummaryFormat.Checked = True Or Chk_GSTR3B_SummaryInReturnFormat.Checked = True _
                Or Chk_GSTR3B_SummaryInSummaryFormat.Checked = True _
                Or Chk_LM_Accounts.Checked = True Or Chk_LM_Address.Checked = True _
                Or Chk_AddrBook_DebtorsCreditors.Checked = True _
                Or Chk_ContactDetails.Checked = True Or Chk_EmailId.Checked = True Or Chk_LM_Bank.Checked = True Or Chk_LM_BillWise.Checked = True _
                Or Chk_LM_PAN.Checked = True Or Chk_LM_TDS.Checked = True Or Chk_LM_GST.Checked = True Or Chk_LM_VAT.Checked = True _
                Or Chk_LM_AllLedgerMasters.Checked = True Or Chk_Stock_Group.Checked = True Or Chk_LM_DuplicatePAN.Checked = True _
                Or Chk_LM_DuplicateGSTIN.Checked = True Or Chk_NegativeCash.Checked = True _
                Or Chk_CompanyInfo.Checked = True Or Chk_CompanyFeatures.Checked = True Or Chk_SecurityFeatures.Checked = True _
                Or Chk_SysInfo.Checked = True _
                Or Chk_LicInfo.Checked = True Or Chk_StatutoryInfo.Checked = True) Then
            Else
                ' Returns before any connection is made; the form stays open so the user can tick
                ' a box and press OK again.
                MessageBox.Show("Please select at least any one master to display!", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Globals.ThisAddIn.Application.ScreenUpdating = False

            ' This block only checks that the data source can be reached and queried. Its own
            ' Catch is empty, so an exception not handled by the nested blocks is ignored and the
            ' reports still run.
            Try

                ' sSQL and sFrom make up the probe query. The column list with its bracketed
                ' aliases is sent as is; no value from the result is read, only whether the open
                ' succeeds.
                Dim sSQL As String = Nothing
                Dim sFrom As String = Nothing
                sSQL = "$Name,$Category,$TaxType as [Tax Type],$Section,$ExemptionSection as [Exemption Section],$DeductionSection as [Deduction Section],$IsITExempted as [IS IT Exempted]"
                ' The probe reads this one collection whatever reports are ticked. A failure here
                ' is reported with the message asking the user to open the source and select a
                ' company.
                sFrom = "IncomeTaxClassificationList"
                ' con and rs are late-bound COM objects (Dim without a type, created through
                ' CreateObject), so ADO members such as Open and CursorLocation are resolved at
                ' run time and need Option Strict Off.
                Dim con = Nothing
                Dim rs = Nothing
                Dim i As Integer
                Try


                    ' IntPtr.Size gives the bitness of the running Excel process: 4 bytes for
                    ' 32-bit, 8 for 64-bit. An ODBC DSN must match the process bitness, so each
                    ' case opens the DSN registered for that bitness.
                    If IntPtr.Size = 4 Then
                        ' Both branches create the same ADODB.Connection through COM; only the DSN
                        ' differs.
                        con = CreateObject("ADODB.Connection")
                        ' Open throws when the DSN is missing or the source behind it does not
                        ' answer; that is caught just below and treated as the source not being
                        ' open.
                        con.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        con = CreateObject("ADODB.Connection")
                        con.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' Cleanup order on this path: HttpReplace, EndProgressBar, repainting on, then
                    ' the message.
                    HttpReplace()


                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    ' Exit Sub leaves without closing the form, so the user can open the data
                    ' source and press OK again.
                    MessageBox.Show("Tally is not opened. Please open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub

                End Try
                i = 1

                Try
                    ' Each HttpReplace call in this method is wrapped in its own Try; here the
                    ' Catch is empty, so a failure is ignored and the probe still runs.
                    HttpReplace()

                Catch ex As Exception

                End Try
                Try
                    ' A fresh Recordset is created for the probe; it is opened against con and
                    ' closed at once.
                    rs = CreateObject("ADODB.Recordset")

                    ' The cursor location is set before Open, since ADO applies it when the
                    ' recordset is opened.
                    rs.CursorLocation = 3
                    ' The query text is built by concatenating the two fixed strings, e.g. "Select
                    ' $Name,$Category,... from  IncomeTaxClassificationList ", with no user input
                    ' involved.
                    rs.Open("Select " & sSQL & " from  " & sFrom & " ", con, 1, 3)
                    ' Both objects are closed here and neither is passed to a report routine, so
                    ' the probe's connection is not reused below.
                    rs.Close()
                    con.Close()




                    Try
                        HttpReplace()

                    Catch ex As Exception

                    End Try
                Catch ex As Exception

                    ' con is checked for Nothing before Close, covering the case where neither
                    ' bitness branch assigned it.
                    If con IsNot Nothing Then con.Close()
                    HttpReplace()

                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    ' This message differs from the connection failure above: the connection
                    ' opened but the query failed, so the user is also asked to select a company.
                    ' The form again stays open.
                    MessageBox.Show("Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try


            Catch ex As Exception

            End Try

            ' Runs once, after the probe and before the first report block.
            Try
                HttpReplace()

            Catch ex As Exception

            End Try

            ' The company and system information reports, from this block through the statutory
            ' one, call only their routine, HttpReplace and processThread.Close(), without
            ' FreezeHeaderRow.
            If Chk_CompanyInfo.Checked = True Then
                ' Pattern used throughout: the report routine runs in its own Try with an empty
                ' Catch, so a failing report is skipped silently and the next ticked report still
                ' runs.
                Try
                    Company_Info()
                Catch ex As Exception

                End Try
                ' If HttpReplace fails, its Catch turns alerts and repainting back on, and
                ' processing carries on to the next block with those settings on.
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
                ' processThread.Close() sits outside any inner Try; if it throws, the outer Catch
                ' ends the run and no later report is built.
                PRISAREX_PF.processThread.Close()
            End If
            If Chk_CompanyFeatures.Checked = True Then
                Try
                    CompanyFeatures()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
                PRISAREX_PF.processThread.Close()
            End If
            If Chk_SecurityFeatures.Checked = True Then
                Try
                    SecurityFeatures()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
                PRISAREX_PF.processThread.Close()
            End If
            If Chk_SysInfo.Checked = True Then
                Try
                    SystemInfo()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
                PRISAREX_PF.processThread.Close()
            End If
            If Chk_LicInfo.Checked = True Then
                Try
                    LicenseInfo()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
                PRISAREX_PF.processThread.Close()
            End If
            ' Last of the company and system reports; from the next block on, FreezeHeaderRow is
            ' added to the sequence.
            If Chk_StatutoryInfo.Checked = True Then
                Try
                    StatutoryInfo()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
                PRISAREX_PF.processThread.Close()
            End If

            ' Stock group details run before the ledger master reports, even though its box is
            ' near the end of the guard list.
            If Chk_Stock_Group.Checked = True Then
                Try

                    StockGroupDetails()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
                ' FreezeHeaderRow runs after HttpReplace and before processThread.Close(). It is
                ' outside any Try, so an exception from it also aborts the remaining reports
                ' through the outer Catch.
                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If

            ' Ledger master reports follow. The order of these blocks fixes the order in which
            ' reports are produced, independent of the order of the checks in the guard above.
            If Chk_LM_Accounts.Checked = True Then
                Try

                    LM_Account()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If

            If Chk_LM_Address.Checked = True Then
                Try

                    ' Chk_LM_Address calls LM_Address_Old, so the routine name does not mirror the
                    ' box name; go by this call when tracing a report.
                    LM_Address_Old()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If

            ' The only box that drives two routines: creditors first, then debtors, each in its
            ' own Try so a failure in the creditors routine does not stop the debtors one.
            If Chk_AddrBook_DebtorsCreditors.Checked = True Then
                Try

                    LM_AddressBook4Creditors()
                Catch ex As Exception

                End Try
                Try

                    LM_AddressBook4Debtors()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
                ' HttpReplace, FreezeHeaderRow and processThread.Close() run once for the pair,
                ' after the debtors routine.
                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If

            If Chk_ContactDetails.Checked = True Then
                Try

                    LM_ContactDetails()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If
            If Chk_EmailId.Checked = True Then
                Try

                    ' Chk_EmailId is likewise wired to a routine ending in _Old, LM_EmailID_Old.
                    LM_EmailID_Old()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If

            If Chk_LM_Bank.Checked = True Then
                Try

                    LM_Bank()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If
            ' Bill-wise, PAN, TDS, GST and VAT ledger details each have an identical block; only
            ' the routine called differs.
            If Chk_LM_BillWise.Checked = True Then
                Try

                    LM_BillWise()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If

            If Chk_LM_PAN.Checked = True Then
                Try

                    LM_PAN()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If
            If Chk_LM_TDS.Checked = True Then
                Try

                    LM_TDS()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If

            If Chk_LM_GST.Checked = True Then
                Try

                    LM_GST()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If

            If Chk_LM_VAT.Checked = True Then
                Try

                    LM_VAT()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If

            ' The duplicate PAN and GSTIN reports are the only blocks that call Add_Filter, each
            ' time after FreezeHeaderRow.
            If Chk_LM_DuplicatePAN.Checked = True Then
                Try

                    LM_DuplicateOfPAN()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                Add_Filter()
                PRISAREX_PF.processThread.Close()
            End If

            If Chk_LM_DuplicateGSTIN.Checked = True Then
                Try

                    LM_DuplicateOfGSTIN()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                Add_Filter()
                PRISAREX_PF.processThread.Close()
            End If

            ' LM_NegativeCashReports is driven by Chk_NegativeCash, a box without the LM_ prefix.
            If Chk_NegativeCash.Checked = True Then
                Try

                    LM_NegativeCashReports()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If

            ' This block is independent of the individual ledger master boxes above; ticking it
            ' together with them calls each of those routines as well as this one.
            If Chk_LM_AllLedgerMasters.Checked = True Then
                Try

                    LM_AllLedgerMasters()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If
            ' GST rate reports: two detail views (rate-wise and group-wise), then two summary
            ' views, each behind its own box.
            If Chk_GSTRates_DetailsRate.Checked = True Then
                Try

                    GSTRates_DetailsRateWise()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If
            If Chk_GSTRates_DetailsGroup.Checked = True Then
                Try

                    GSTRates_DetailsGroupWise()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If
            If Chk_GSTRates_SummaryRate.Checked = True Then
                Try

                    GSTRates_SummaryRateWise()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If
            If Chk_GSTRates_SummaryGroup.Checked = True Then
                Try

                    GSTRates_SummaryGroupWise()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If
            ' UQC reports come in four boxes, details and summary each in a show-all and an
            ' unmapped-only variant, each calling its matching routine.
            If Chk_GSTUQC_DetailsShowAll.Checked = True Then
                Try

                    GSTUQC_DetailsShowAll()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If
            If Chk_GSTUQC_DetailsShowUnmapped.Checked = True Then
                Try

                    GSTUQC_DetailsShowUnmapped()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If
            If Chk_GSTUQC_SummaryShowAll.Checked = True Then
                Try

                    GSTUQC_SummaryShowAll()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If
            If Chk_GSTUQC_SummaryShowUnmapped.Checked = True Then
                Try

                    GSTUQC_SummaryShowUnmapped()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If
            If Chk_GSTR1DocSummary.Checked = True Then
                Try

                    GST_GSTR1DocSummary()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If
            ' Chk_GSTRHSNSummary calls GST_GSTR2HSNSACSummary; the box name carries no 2.
            If Chk_GSTRHSNSummary.Checked = True Then
                Try

                    GST_GSTR2HSNSACSummary()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If
            If Chk_PartyGSTIN.Checked = True Then
                Try

                    GST_PartyGSTIN()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If
            If Chk_GSTR1_Details.Checked = True Then
                Try

                    GSTR1_Details()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If
            ' GSTR1 has a details box and a summary box, called in that order when both are
            ' ticked.
            If Chk_GSTR1_Summary.Checked = True Then
                Try

                    GSTR1_Summary()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If
            ' Chk_GSTR2 is a single box calling GSTR2_Details; unlike GSTR1 there is no summary
            ' variant.
            If Chk_GSTR2.Checked = True Then
                Try

                    GSTR2_Details()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If
            ' GSTR3B is split into four boxes: details or summary, each in return format or
            ' summary format.
            If Chk_GSTR3B_DetailsInReturnFormat.Checked = True Then
                Try

                    GSTR3B_DetailsInReturnFormat()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If
            If Chk_GSTR3B_DetailsInSummaryFormat.Checked = True Then
                Try

                    GSTR3B_DetailsInSummaryFormat()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If
            If Chk_GSTR3B_SummaryInReturnFormat.Checked = True Then
                Try

                    GSTR3B_SummaryInReturnFormat()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If
            If Chk_GSTR3B_SummaryInSummaryFormat.Checked = True Then
                Try

                    GSTR3B_SummaryInSummaryFormat()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If

            ' GST related ledgers run after the GST returns, even though its box sits earlier in
            ' the guard list.
            If Chk_GST_RelatedLedgers.Checked = True Then
                Try

                    GST_Related_Ledgers()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If
            ' Accounting reports start here. Chk_RevenueLedgers lacks the Acc_ prefix yet belongs
            ' to this group, calling Accounting_RevenueLedgers.
            If Chk_Acc_Ledgers.Checked = True Then
                Try

                    Accounting_Ledgers()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If
            If Chk_RevenueLedgers.Checked = True Then
                Try

                    Accounting_RevenueLedgers()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If
            If Chk_Acc_Groups.Checked = True Then
                Try

                    Accounting_Groups()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If
            If Chk_Acc_Voucher.Checked = True Then
                Try

                    Accounting_Vouchers()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If

            ' Chk_Acc_GroupSummary calls Accounting_GroupConfig rather than a routine with Summary
            ' in its name.
            If Chk_Acc_GroupSummary.Checked = True Then
                Try

                    Accounting_GroupConfig()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If
            If Chk_Acc_ExpenseLedgers.Checked = True Then
                Try

                    Accounting_ExpenseLedger()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If

            ' Inventory reports follow the same report, HttpReplace, FreezeHeaderRow,
            ' processThread.Close() sequence.
            If Chk_Inv_Godowns.Checked = True Then

                Try
                    Inventory_Godowns()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()

            End If

            If Chk_Inv_StackItems.Checked = True Then

                Try
                    Inventory_StackItems()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()

            End If
            If Chk_Inv_ItemMovementAnalysis.Checked = True Then

                Try
                    Inventory_ItemMovementAnalysis()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()

            End If
            If Chk_Inv_PriceList.Checked = True Then
                Try

                    Inventory_PriceList()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True

                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()

            End If
            If Chk_Inv_CategoryAnalysis.Checked = True Then
                Try

                    Inventory_CategoryAnalysis()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()

            End If
            ' Names cross over here: Chk_Inv_GrpSummary calls Inventory_StockGroup, while
            ' Chk_Inv_StockGroupItem below calls Inventory_GroupSummary.
            If Chk_Inv_GrpSummary.Checked = True Then
                Try

                    Inventory_StockGroup()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()

            End If

            If Chk_Inv_StockGroupItem.Checked = True Then
                Try

                    Inventory_GroupSummary()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()

            End If

            ' Cost reports: breakup, ledger-wise breakup, category and category summary, in that
            ' order.
            If Chk_Cost_CostBreakup.Checked = True Then
                Try

                    CostBreakup()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If
            If Chk_Cost_LedgerCostBreakup.Checked = True Then
                Try

                    LedgerCostBreakup()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If
            If Chk_Cost_CostCategory.Checked = True Then
                Try

                    CostCategory()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If
            ' Chk_Cost_CategorySum calls CategorySummary, a routine without the Cost prefix.
            If Chk_Cost_CategorySum.Checked = True Then
                Try

                    CategorySummary()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If

            ' Compliance reports: income tax classification, then TDS rates when both are ticked.
            If Chk_Compli_ITClassification.Checked = True Then

                Try
                    Compliances_ITClassification()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()

            End If
            If Chk_Compli_TDSRates.Checked = True Then
                Try

                    Compliances_TDSRates()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If

            ' Payroll reports run last of all: employee, pay information, then the PT computation.
            If Chk_Payroll_Employee.Checked = True Then

                Try
                    Payroll_Employee()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()

            End If
            If Chk_Payroll_PayInfo.Checked = True Then

                Try
                    Payroll_PayInfo()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()

            End If
            ' Last report block; after it, control goes straight to the Sheet1 cleanup.
            If Chk_Payroll_PTComputation.Checked = True Then
                Try

                    Payroll_PTComputation()
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()

                Catch ex As Exception
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try
                FreezeHeaderRow()
                PRISAREX_PF.processThread.Close()
            End If

            ' Cleanup after all reports: removes the default sheet by its name Sheet1.
            Try
                ' Set again because a HttpReplace failure handler above may have turned alerts
                ' back on; without it Excel would ask to confirm the deletion.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Sheets("Sheet1") throws if no sheet has that name, and Excel refuses to delete
                ' the last visible sheet; both cases fall into the empty Catch and the run
                ' continues.
                Globals.ThisAddIn.Application.Sheets("Sheet1").Delete()
            Catch ex As Exception


            End Try


            ' EndProgressBar is called here, again just before the success message, and once more
            ' at the very end.
            EndProgressBar()
            ' This Try wraps the finishing steps so that a failure in them still ends with Excel
            ' settings restored.
            Try
                ' SheetName is assigned, not declared, in this method, so the active sheet's name
                ' is left in that shared variable where other members can read it.
                SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                ' If the active sheet is still named Sheet1, for example because the delete above
                ' failed, Exit Try skips the index sheet and the success message; the settings are
                ' still restored and the form closed below.
                If SheetName = "Sheet1" Then
                    Exit Try

                End If
                ' Either of the two index-sheet boxes calls IndexSheet4MasterInfo once; since
                ' neither is in the guard at the top, it only runs alongside at least one report.
                If (Chk_IndexSheet.Checked = True) Or (Chk_IndexSheet1.Checked = True) Then
                    IndexSheet4MasterInfo()
                End If

                ' This HttpReplace has no Try of its own; a failure drops to the Catch below and
                ' skips the success message.
                HttpReplace()

                EndProgressBar()

                ' Shown even if individual reports failed, since their exceptions were swallowed
                ' in the blocks above.
                MessageBox.Show("Successfully Imported All Master Details", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)


                ' Repainting is turned on here on success; the lines after End Try repeat this for
                ' every outcome.
                Globals.ThisAddIn.Application.ScreenUpdating = True
            Catch ex As Exception
                ' A failure while building the index or showing the message ends here with both
                ' settings restored.
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End Try
            ' Reached after the inner Try whether it finished, exited early or caught an
            ' exception.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True

        Catch ex As Exception
            ' Only repainting is turned back on here; the lines after the outer Try restore alerts
            ' as well.
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try

        ' Final restore runs on every path that got past the connection probe; the early Exit Sub
        ' paths never reach it.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
        EndProgressBar()
        ' The form closes only after all ticked reports have been attempted, so the dialog stays
        ' up for the whole run.
        Me.Close()

    End Sub



End Class
