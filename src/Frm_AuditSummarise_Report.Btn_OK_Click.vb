' Runs the audit-summary report build when OK is clicked. The handler first checks that at least
' one of the six report boxes is ticked and that the ODBC data source answers. It then runs each
' ticked report builder in a fixed order against the active Excel workbook. Each builder leaves
' its output on the active sheet, and that sheet's name is appended to the shared ShtArrangement
' list. After all builders finish, the list is copied into lb_ArrangeSheets and used to move those
' sheets to the front in list order, then an index sheet is optionally added. The radio buttons
' choose between the plain balance routine and a custom-period routine whose dates go into
' gReMinVal and gReMaxVal.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Management
Imports System.Data.Odbc
Imports Microsoft.Win32
Partial Public Class Frm_AuditSummarise_Report
    Inherits System.Windows.Forms.Form


    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        ' ShtArrangement outlives a single click, so it is cleared first to keep sheet names from
        ' an earlier run out of the reordering below.
        ShtArrangement.Clear()
        Try
            ' With all six report boxes unticked, a prompt is shown and the handler returns before
            ' any Excel setting is changed, so nothing needs restoring. Chk_IndexSheet is not part
            ' of this test, and the index sheet is only built when a report box is also ticked.
            If Chk_SummaryofBalances.Checked = False And Chk_TransactionSummary.Checked = False And Chk_LedgerVoucherSummary.Checked = False And Chk_ExpenseLedgerVoucherSummary.Checked = False And Chk_ExpLedgerVoucherColumnar.Checked = False And Chk_TB_LedgersWithGroup.Checked = False Then
                System.Windows.Forms.MessageBox.Show("Please select at least any one to perform this function", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        Try
            ' Screen updating and alerts stay off for the whole run, so the sheet deletes below
            ' proceed without confirmation prompts. Every later exit path turns both back on.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            STartProgressBar()
            Try
                Dim Fld2Retrieve As String = Nothing
                Dim TallyTable As String = Nothing


                ' Opening this query is the connection check. On success the recordset and
                ' connection are closed straight away, and on failure the whole run is abandoned
                ' with the connection message.
                Fld2Retrieve = "$Name,$Category,$TaxType as [Tax Type],$Section,$ExemptionSection as [Exemption Section],$DeductionSection as [Deduction Section],$IsITExempted as [IS IT Exempted]"
                TallyTable = "IncomeTaxClassificationList"

                STartProgressBar()

                Dim adoConStr64 As Object
                Dim adoRSTallyDB As Object


                adoConStr64 = Nothing
                adoRSTallyDB = Nothing
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN whose
                    ' driver matches the bitness of the hosting Excel process is opened.
                    If IntPtr.Size = 4 Then
                        adoConStr64 = CreateObject("ADODB.Connection")
                        adoConStr64.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        adoConStr64 = CreateObject("ADODB.Connection")
                        adoConStr64.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' On connection failure the Excel settings turned off above are restored, then
                    ' the form closes and the handler leaves, so no report runs without a data
                    ' source.
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    System.Windows.Forms.MessageBox.Show("Cannot Connect to Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Close()
                    Exit Sub
                End Try

                Dim iFld As Integer = 1
                Try
                    adoRSTallyDB = CreateObject("ADODB.Recordset")
                    ' A client-side cursor (3) is used, and the Open arguments 1 and 3 are the ADO
                    ' keyset-cursor and optimistic-lock constants.
                    adoRSTallyDB.CursorLocation = 3 'adUseClient
                    adoRSTallyDB.Open("Select " & Fld2Retrieve & " from  " & TallyTable & " ", adoConStr64, 1, 3)


                    Try
                        HttpReplace()
                    Catch ex1 As Exception
                    End Try
                    ' Close errors are swallowed here, so a failed close cannot push a successful
                    ' check into the failure branch below.
                    Try
                        adoRSTallyDB.Close()
                        adoConStr64.Close()
                    Catch ex1 As Exception

                    End Try


                Catch ex As Exception
                    ' The connection may have opened even though the query failed, so it is closed
                    ' here. If it was never created, the resulting error is ignored.
                    Try
                        adoConStr64.Close()
                    Catch ex1 As Exception
                    End Try
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    System.Windows.Forms.MessageBox.Show("Cannot Connect to Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Close()
                    Exit Sub
                End Try

            Catch ex As Exception
            End Try

            ' ListOfLedgers runs once, after the connection check and before any report builder,
            ' whichever boxes are ticked.
            ListOfLedgers()

            If Chk_SummaryofBalances.Checked = True Then
                WINCER_PF.processThread.Show("Loading Summarise of Balances Transactions...Please Wait")
                Try
                    Dim F2B As New Frm_VerifyBalance
                    If Rb_TallyGateway.Checked = True Then
                        F2B.VerifyBalance()
                        ' The helper form is never shown. It is closed when its grid came back
                        ' empty and disposed otherwise.
                        If F2B.Dgv_Display.Rows.Count = 0 Then
                            F2B.Close()
                        Else
                            F2B.Dispose()
                        End If
                    ElseIf Rb_Custom.Checked = True Then
                        ' The picked dates are written as day/month/year text with no zero
                        ' padding, so single-digit days and months stay one digit.
                        gReMinVal = Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year
                        gReMaxVal = Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year
                        F2B.VerifyBalance1()
                        If F2B.Dgv_Display.Rows.Count = 0 Then
                            F2B.Close()
                        Else
                            F2B.Dispose()
                        End If
                    End If
                Catch ex As Exception
                    ' A builder failure only ends the progress bar, and the cleanup and sheet
                    ' registration below still run.
                    EndProgressBar()
                End Try
                RemoveNotApplicable()
                EndProgressBar()
                ' Whichever sheet is active after the builder is taken as this report's sheet, so
                ' each builder must leave its output sheet active.
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            End If

            If Chk_TransactionSummary.Checked = True Then
                WINCER_PF.processThread.Show("Loading Transactions Summary reports...Please Wait")
                Try
                    TransactionsSummary()
                    ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                    ' When A1 reads "No Records Found", the extract and logic steps are skipped.
                    ' Otherwise Chk_TS_MVF picks the MVF variant of both steps, and the extract
                    ' always runs before the logic.
                    If Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "No Records Found" Then

                    Else
                        If Chk_TS_MVF.Checked = True Then
                            Extract_TransactionSummaryWithMVF()
                        Else
                            Extract_TransactionSummary()
                        End If
                        If Chk_TS_MVF.Checked = True Then
                            TransactionLogicWithMVF()
                        Else
                            TransactionLogic()
                        End If
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                    End If
                Catch ex As Exception
                    EndProgressBar()
                End Try

                Delete_ParentAndPrimaryGroup()
                RemoveNotApplicable()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            End If

            If Chk_LedgerVoucherSummary.Checked = True Then
                WINCER_PF.processThread.Show("Loading Ledger Voucher Summary reports...Please Wait")

                LedgerVoucherSummary()
                Try
                    ' The builder's sheet gets a fixed name, and A1 is selected so that AutoFilter
                    ' applies to the region around it. Errors are swallowed, for example when a
                    ' sheet of that name already exists.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "LedVchSummary_All"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try

                Delete_ParentAndPrimaryGroup()
                RemoveNotApplicable()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            End If

            If Chk_ExpenseLedgerVoucherSummary.Checked = True Then
                WINCER_PF.processThread.Show("Loading Expense Ledger Voucher Summary reports...Please Wait")
                LedgerVoucherSummary_Expenses()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "LedVchSummary_Expenses"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try

                Delete_ParentAndPrimaryGroup()
                RemoveNotApplicable()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            End If

            If Chk_ExpLedgerVoucherColumnar.Checked = True Then
                WINCER_PF.processThread.Show("Loading Ledger Voucher Expense Summary Columnar reports...Please Wait")

                LedgerVoucherExpense_Columnar()
                Delete_ParentAndPrimaryGroup()
                RemoveNotApplicable()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Sht2Delete names a sheet to remove after the columnar build. This delete has no
                ' inner Try, so if it throws, control jumps to the outer catch and the later
                ' reports, reordering and save are skipped.
                Globals.ThisAddIn.Application.Sheets(Sht2Delete).Delete()

                EndProgressBar()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "LedVchExp_Columnar"
                Catch ex As Exception
                End Try
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)

            End If

            If Chk_TB_LedgersWithGroup.Checked = True Then
                WINCER_PF.processThread.Show("Loading Trial Balance - Ledgers With Groups reports...Please Wait")
                TB_LedgersWithGroup()
                Delete_ParentAndPrimaryGroup()
                RemoveNotApplicable()
                EndProgressBar()
                ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
            End If

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Deleted_ShtName1 is a sheet name held outside this handler. If no such sheet
                ' exists, the error is ignored.
                Globals.ThisAddIn.Application.Sheets(Deleted_ShtName1).Delete()
            Catch ex As Exception

            End Try


            Try
                lb_ArrangeSheets.Items.Clear()
                ' The list box mirrors ShtArrangement in order, and the reordering loop reads
                ' sheet names from the list box rather than from the list.
                For rws As Integer = 0 To ShtArrangement.Count - 1
                    lb_ArrangeSheets.Items.Add(ShtArrangement(rws).ToString)
                Next
            Catch ex As Exception
            End Try

            Try
                ' Items 1 to n-1 are each moved before the sheet at their own index, then item 0
                ' is moved to the front. For example, with names A, B and C, B goes before sheet
                ' 1, then C before sheet 2, then A before sheet 1, so the tabs read A, B, C.
                For rws As Integer = 0 To lb_ArrangeSheets.Items.Count - 2
                    Try
                        ' A name whose sheet cannot be activated or moved is skipped, and the loop
                        ' carries on.
                        Globals.ThisAddIn.Application.Sheets(lb_ArrangeSheets.Items(rws + 1)).Activate()
                        Globals.ThisAddIn.Application.Sheets(lb_ArrangeSheets.Items(rws + 1)).Move(Before:=Globals.ThisAddIn.Application.Sheets(rws + 1))
                    Catch ex As Exception
                    End Try
                Next
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                ' An empty list makes Items(0) throw, which skips this final move without error.
                Globals.ThisAddIn.Application.Sheets(lb_ArrangeSheets.Items(0).ToString).Activate()
                Globals.ThisAddIn.Application.Sheets(lb_ArrangeSheets.Items(0).ToString).Move(Before:=Globals.ThisAddIn.Application.Sheets(1))
            Catch ex As Exception
            End Try


            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The workbook's default "Sheet1" is removed if present. The delete fails silently
                ' when no such sheet exists or when it is the only sheet left.
                Globals.ThisAddIn.Application.Sheets("Sheet1").Delete()
            Catch ex As Exception
            End Try
            Try
                If Chk_IndexSheet.Checked = True Then
                    If Chk_SummaryofBalances.Checked = True Or Chk_TransactionSummary.Checked = True Or Chk_LedgerVoucherSummary.Checked = True Or Chk_ExpenseLedgerVoucherSummary.Checked = True Or Chk_ExpLedgerVoucherColumnar.Checked = True Or Chk_TB_LedgersWithGroup.Checked Then
                        Dim RtnVal As String = Nothing
                        RtnVal = Globals.ThisAddIn.Application.ActiveSheet.Name
                        ' If "Sheet1" is still the active sheet, no report sheet is assumed to
                        ' have been produced, so IndexSheet is skipped. The success message below
                        ' uses the same test.
                        If RtnVal = "Sheet1" Then
                        Else
                            IndexSheet()
                        End If

                    End If
                End If
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()

            Try
                If Chk_SummaryofBalances.Checked = True Or Chk_TransactionSummary.Checked = True Or Chk_LedgerVoucherSummary.Checked = True Or Chk_ExpenseLedgerVoucherSummary.Checked = True Or Chk_ExpLedgerVoucherColumnar.Checked = True Or Chk_TB_LedgersWithGroup.Checked Then
                    Dim RtnVal As String = Nothing
                    RtnVal = Globals.ThisAddIn.Application.ActiveSheet.Name
                    If RtnVal = "Sheet1" Then
                    Else
                        System.Windows.Forms.MessageBox.Show("Successfully Imported the Audit Summarise Records.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                    End If
                End If
            Catch ex As Exception
            End Try

        Catch ex As Exception
            ' Any error not caught further in lands here and restores the Excel settings. The form
            ' still closes afterwards.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
        ' These lines run on every path that reaches the end of the handler, including the outer
        ' catch, so the form closes and the settings are restored even after a failure.
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway.CheckedChanged
        If Rb_TallyGateway.Checked = True Then
            ' Gateway mode hides the custom period, whose dates are only read when Rb_Custom is
            ' checked.
            Grp_CustomPeriod.Visible = False
        End If
    End Sub

    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom.CheckedChanged
        If Rb_Custom.Checked = True Then
            ' GettingActiveFinYearStart runs each time Custom becomes checked, before the date
            ' group is shown.
            GettingActiveFinYearStart()
            Grp_CustomPeriod.Visible = True
        End If
    End Sub

    Private Sub Chk_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_SelectAll.Click
        ' The six report boxes follow Chk_SelectAll, while Chk_IndexSheet and Chk_TS_MVF are left
        ' unchanged. Because this handles Click, setting the boxes in code does not feed back into
        ' Chk_SelectAll.
        If Chk_SelectAll.Checked = True Then
            Chk_SummaryofBalances.Checked = True
            Chk_TransactionSummary.Checked = True
            Chk_LedgerVoucherSummary.Checked = True
            Chk_ExpenseLedgerVoucherSummary.Checked = True
            Chk_ExpLedgerVoucherColumnar.Checked = True
            Chk_TB_LedgersWithGroup.Checked = True
        Else
            Chk_SummaryofBalances.Checked = False
            Chk_TransactionSummary.Checked = False
            Chk_LedgerVoucherSummary.Checked = False
            Chk_ExpenseLedgerVoucherSummary.Checked = False
            Chk_ExpLedgerVoucherColumnar.Checked = False
            Chk_TB_LedgersWithGroup.Checked = False
        End If

    End Sub

    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        Try
            ' TCAAT_Pro_SelectState picks which help file and topic page open. Errors, such as a
            ' help file that cannot be found, are swallowed.
            If TCAAT_Pro_SelectState = True Then
                System.Windows.Forms.Help.ShowHelp(CType(Me, System.Windows.Forms.Control), gReHelpFile_TCPro, HelpNavigator.Topic, "LedgerScrutiny.html")
            Else
                System.Windows.Forms.Help.ShowHelp(CType(Me, System.Windows.Forms.Control), TCAAT_gReHelpFile, HelpNavigator.Topic, "Audit_Summaries.html")
            End If

        Catch ex As Exception
        End Try
    End Sub
End Class
