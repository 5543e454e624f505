' Turns the converted services data in dtPreview into an editable voucher grid on a new
' Frm_PreviewServices, shows that form modally, and afterwards saves the Excel workbook and
' deletes two working sheets. The click handler first stops on a missing bank-statement path, on
' the Input tab being selected, or on an empty sales grid. It then calls PreviewData, which must
' fill dtPreview before any grid row is made. Chk_Services_TotalMultipleTransInSigleRow picks one
' of two fill loops: one sums repeated ledger and cost-centre lines of a voucher and queues the
' older rows for removal, the other copies each source row unchanged. The summing loop also
' updates this form's Ary_Row2DeleteInCC, CC_OldValue, Row2AddForDeletion4Dr and
' Row2AddForDeletion4Cr, and both loops use the GlobalVariable1 flags and the host Excel
' application through Globals.ThisAddIn.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Win32
Imports System.Deployment.Application
Imports Microsoft.Office.Core
Partial Public Class Frm_ServicesConvertData
    Inherits System.Windows.Forms.Form


#Region "Button's"

    ''' <summary>
    ''' Builds the voucher preview grid from dtPreview, shows it modally, then saves the workbook,
    ''' runs the duplicate voucher-number check on the final sheet and deletes the working sheets.
    ''' Each field sits in its own Try with an empty Catch, so a missing column or a bad value
    ''' leaves that cell blank and the rest goes on.
    ''' </summary>
    Private Sub btn_FormView_Click(sender As Object, e As EventArgs) Handles btn_FormView.Click

        ' Ary_Row2DeleteInCC must hold only grid row indices from this run, so it is emptied
        ' before any row is recorded.
        Ary_Row2DeleteInCC.Clear()

        ' The flag is reset before each preview. closeform is read after the preview dialog
        ' returns to decide whether this form closes too.
        GlobalVariable1.closeform = False

        ' When checked, the rows of one voucher that share a ledger, or a cost category and
        ' centre, are summed into one grid row and the other rows are deleted. When unchecked, the
        ' grid gets one row per source row with no summing.
        If Chk_Services_TotalMultipleTransInSigleRow.Checked = True Then

            ' The whole merged branch runs inside this Try. If an error escapes the inner Try
            ' blocks, for example while the preview form is created or shown, the branch ends with
            ' no message. Control then falls through to the save and sheet-deletion steps after
            ' End If.
            Try
                ' The path check applies only to a bank-statement import; other sources go on with
                ' an empty path.
                If rb_ImportBankStatement.Checked = True And txt_BrowsePath.Text = "" Then
                    ' An empty path with the bank-statement option ends the handler here, before
                    ' PreviewData runs. On this path the workbook is not saved and no working
                    ' sheet is deleted.
                    MessageBox.Show("Please import the Sales format.", "T-CAAT", MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)
                    Exit Sub
                Else
                End If

                ' The test uses the tab page's Name, not its caption, so renaming the page changes
                ' which case stops here. Leaving here also skips the save and deletion steps at
                ' the end of the handler.
                If TabControl1.SelectedTab.Name = "Input" Then
                    MessageBox.Show("Please click on convert data.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' The empty-grid test applies only while TabPage2 is selected. On any other tab
                ' except Input the handler goes on even when dgv_SalesData has no rows, and relies
                ' on the dtPreview count check after PreviewData instead.
                If TabControl1.SelectedTab.Name = "TabPage2" Then
                    If dgv_SalesData.Rows.Count = 0 Then
                        MessageBox.Show("No data available to preview.", "T-CAAT", MessageBoxButtons.OK,
                                        MessageBoxIcon.Information)
                        Exit Sub
                    End If

                End If

                Try
                    ' The flag is only ever set to True here. This handler never sets it back, so
                    ' unchecking the box on a later click does not clear it.
                    If Chk_ISOptional.Checked = True Then GlobalVariable1.IsOptionalValue = True
                Catch ex As Exception
                End Try
                ' PreviewData rebuilds dtPreview. An empty result ends the handler before a
                ' preview form is created.
                PreviewData()

                If dtPreview.Rows.Count = 0 Then
                    MessageBox.Show("No data available. Please select correct options to preview vouchers", "T-CAAT",
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                EndPrb()
                ProgressBar1.Visible = True

                ' A new preview form is built on every click, so the CCAvailable, BWAvailable and
                ' InventoriesAvailable flags read after the loop come only from this run's rows
                ' and never from an earlier preview.
                Dim frm_PreviewFrm As New Frm_PreviewServices

                ' DataGridView is a reference type, so the preview form receives this form's
                ' dgv_Statistics object itself, not a copy. Anything the preview does to its
                ' DataGridView1 acts on the grid shown here.
                frm_PreviewFrm.DataGridView1 = dgv_Statistics

                frm_PreviewFrm.Loadtallydata = False
                ' dtpreviewdata refers to the same DataTable as dtPreview; the table is not
                ' cloned, so the preview form sees exactly the rows the fill loop below reads.
                frm_PreviewFrm.dtpreviewdata = dtPreview
                ' rb_Manual is set before the fill loop runs. The loop reads rb_LoadTallyData on
                ' the preview form to decide whether each ledger name is checked against
                ' ListofLedgers.
                frm_PreviewFrm.rb_Manual.Checked = True
                ' LedgerColforExcel is called only after Loadtallydata and dtpreviewdata have been
                ' assigned, so whatever it reads from them is already in place when it runs.
                frm_PreviewFrm.LedgerColforExcel()
                Try
                    ' If the company name cannot be copied into the preview's file-name box, the
                    ' error is ignored and the preview opens with that box unchanged.
                    frm_PreviewFrm.txt_FileName.Text = txt_CompanyName.Text
                Catch ex As Exception
                End Try

                Dim I As Integer = 0
                I = 1

                ' Value is set to rw, from 0 to Count - 1, which stays below this maximum.
                ProgressBar1.Maximum = dtPreview.Rows.Count

                ' One grid row is added per preview row before filling, so grid row rw always
                ' matches dtPreview row rw inside the loop. Merged rows are only collected in
                ' Array_Rowtoremove and deleted after the loop, which keeps that index match
                ' intact while filling.
                For i1 As Integer = 0 To dtPreview.Rows.Count - 1

                    frm_PreviewFrm.dgv_PreviewData.Rows.Add()
                Next

                Dim J As Integer = 0
                Dim V_SLNO As String = ""
                Dim V_OLDSLNO As String = ""
                ' Led_Name and VchNumber keep the ledger and voucher number of the last new debit
                ' line. VchNumber is also reused to hold the voucher number of a new cost-centre
                ' debit line.
                Dim Led_Name As String = ""
                Dim VchNumber As String = ""
                ' Debits holds the debit written for the current row: a running total for a merged
                ' line or the amount of a new line. It is set back to 0 whenever the debit lists
                ' are emptied.
                Dim Debits As Double = 0.0
                Dim Credits As String = ""
                ' V_OLDSLNO2, Led_Name2 and VchNumber2 are the credit-side counterparts of
                ' V_OLDSLNO, Led_Name and VchNumber. VchNumber2 is also reused for new cost-centre
                ' credit lines.
                Dim V_OLDSLNO2 As String = ""
                Dim Led_Name2 As String = ""
                Dim VchNumber2 As String = ""
                ' CCCredit_Check is the credit running total and plays the same role as Debits on
                ' the credit side. CC_Credits3 plays that role for cost-centre credit amounts.
                Dim CCCredit_Check As Double = 0.0
                ' For debits, CC_Credits receives the cost category of a new cost-centre debit
                ' line and CC_CostCentre4 receives its cost centre. For credits, CCName4 and
                ' CCDate4 take those two values.
                Dim CC_Credits As String = ""
                Dim CC_CostCentre4 As String = ""
                ' CC_Debits carries the cost-centre debit amount written for the current row,
                ' either a summed total or the amount of a new cost-centre line, and is zeroed
                ' whenever the debit lists are emptied.
                Dim CC_Debits As Double = 0.0
                Dim CCName4 As String = ""
                Dim CCDate4 As String = ""
                Dim CC_Credits3 As Double = 0.0

                ' Holds one entry per debit line recorded for the current voucher, kept at
                ' matching indices. The cost-centre steps below also append to the voucher-number
                ' and row-position lists.
                Dim Array_Debit_Rowposition As New ArrayList()
                Dim Array_Debit_Slno As New ArrayList()
                Dim Array_Debit_LedName As New ArrayList()
                Dim Array_Debit_VchNumber As New ArrayList()
                Dim Array_Debit_Value As New ArrayList()

                ' The credit lists mirror the debit lists: for each new credit line, the serial,
                ' ledger, voucher number, running amount and grid row sit at the same index. They
                ' are emptied by the same per-voucher rules, keyed on the credit check values.
                Dim Array_Credit_Rowposition As New ArrayList()
                Dim Array_Credit_Slno As New ArrayList()
                Dim Array_Credit_LedName As New ArrayList()
                Dim Array_Credit_VchNumber As New ArrayList()
                Dim Array_Credit_Value As New ArrayList()

                ' For each cost-centre debit line of the current voucher, category, centre and
                ' summed amount sit at the same index.
                Dim Array_CC_Debit_CostCategory As New ArrayList()
                Dim Array_CC_Debit_CostCentre As New ArrayList()
                Dim Array_CC_Debit_Value As New ArrayList()

                ' Cost-centre credit lines use these three lists the same way the debit ones do,
                ' with one entry per new cost-centre credit line of the current voucher.
                Dim Array_CC_Credit_CostCategory As New ArrayList()
                Dim Array_CC_Credit_CostCentre As New ArrayList()
                Dim Array_CC_Credit_Value As New ArrayList()

                ' The Check_Debit_ values describe the row being tested. Each one changes only
                ' when its source cell is non-empty, so a blank cell keeps the previous row's
                ' value. Example: a row with an empty VchNumber under a row with number 17 is
                ' matched as part of voucher 17.
                Dim Check_Debit_SLNo As String = ""
                Dim Check_Debit_LedName As String = ""
                Dim Check_Debit_VchNumber As String = ""
                Dim Check_Debit_Amount As Double = 0.0
                ' When a debit merge is found, DebitRowindex ends up holding the grid row of the
                ' earlier line with the same ledger, and that row is the one queued for removal.
                Dim DebitRowindex As Integer = 0
                ' Grid row indices of lines folded into a later row. They are removed only after
                ' the loop, so filling by rw stays aligned.
                Dim Array_Rowtoremove As New ArrayList()
                ' The Check_Credit_ values follow the same refresh rule as the debit ones. When a
                ' credit merge is found, CreditRowindex takes the grid row of the earlier credit
                ' line.
                Dim Check_Credit_SLNo As String = ""
                Dim Check_Credit_LedName As String = ""
                Dim Check_Credit_VchNumber As String = ""
                Dim Check_Credit_Amount As Double = 0.0
                Dim CreditRowindex As Integer = 0
                ' The debit and credit copies of category and centre are always set together from
                ' the same cells. They differ only in which lists they are tested against.
                Dim Check_CC_Debit_CostCategory As String = ""
                Dim Check_CC_Debit_CostCentre As String = ""
                Dim Check_CC_Debit_Amount As Double = 0.0

                Dim Check_CC_Credit_CostCategory As String = ""
                Dim Check_CC_Credit_CostCentre As String = ""
                Dim Check_CC_Credit_Amount As Double = 0.0
                Dim CCRowindex As Integer = 0
                Dim CC_Debits2 As Double = 0.0
                Dim CCCredit_Check2 As Double = 0.0

                ' Grid row rw receives dtPreview row rw. The check values and the per-voucher
                ' lists carry over from one iteration to the next, so lines of one voucher merge
                ' only while they follow each other. A row with another non-empty serial in
                ' between resets the lists at the top of the next iteration.
                For rw = 0 To dtPreview.Rows.Count - 1

                    V_SLNO = ""
                    Credits = ""
                    J = J + 1

                    Try
                        ' In this mode the SlNo cell gets the voucher number, not the serial. The
                        ' check serials are refreshed only from a non-empty SlNo, so a row with a
                        ' blank SlNo is treated as part of the previous voucher.
                        If dtPreview.Rows(rw)("SlNo").ToString <> "" Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("SlNo").Value =
                                dtPreview.Rows(rw)("VchNumber").ToString
                            Check_Debit_SLNo = dtPreview.Rows(rw)("SlNo").ToString
                            Check_Credit_SLNo = dtPreview.Rows(rw)("SlNo").ToString

                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        ' Debit tracking is per voucher. When the serial differs from the serial
                        ' of the last newly recorded debit line, every debit and cost-centre-debit
                        ' list is emptied. Otherwise Row2AddForDeletion4Dr takes the count of
                        ' debit row positions recorded so far, which is used as an offset when a
                        ' row is queued twice.
                        If V_OLDSLNO <> Check_Debit_SLNo Then
                            Debits = 0.0
                            Array_Debit_Slno.Clear()
                            Array_Debit_LedName.Clear()
                            Array_Debit_VchNumber.Clear()
                            Array_Debit_Value.Clear()
                            Array_Debit_Rowposition.Clear()
                            Array_CC_Debit_CostCategory.Clear()
                            Array_CC_Debit_CostCentre.Clear()
                            Array_CC_Debit_Value.Clear()
                            CC_Debits = 0.0
                        Else
                            Row2AddForDeletion4Dr = Array_Debit_Rowposition.Count
                        End If


                        ' The credit lists follow the same per-voucher rule, keyed on V_OLDSLNO2,
                        ' which only a new credit line sets. Row2AddForDeletion4Cr takes the count
                        ' of credit row positions.
                        If V_OLDSLNO2 <> Check_Credit_SLNo Then
                            CCCredit_Check = 0.0
                            Array_Credit_Slno.Clear()
                            Array_Credit_LedName.Clear()
                            Array_Credit_VchNumber.Clear()
                            Array_Credit_Value.Clear()
                            Array_Credit_Rowposition.Clear()
                            Array_CC_Credit_CostCategory.Clear()
                            Array_CC_Credit_CostCentre.Clear()
                            Array_CC_Credit_Value.Clear()
                            CC_Credits3 = 0.0
                        Else
                            Row2AddForDeletion4Cr = Array_Credit_Rowposition.Count
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        ' Check_Debit_LedName here still holds the ledger of an earlier debit row;
                        ' it is refreshed for this row further down. If that ledger is not in the
                        ' list, the debit and cost-centre lists are emptied, but
                        ' Array_Debit_Rowposition is kept.
                        If Array_Debit_Slno.Contains(Check_Debit_SLNo) Then
                            For i5 = 0 To Array_Debit_Slno.Count - 1
                                If Check_Debit_SLNo = Array_Debit_Slno(i5).ToString Then
                                    If Array_Debit_LedName.Contains(Check_Debit_LedName) Then
                                    Else
                                        Debits = 0.0
                                        Array_Debit_Slno.Clear()
                                        Array_Debit_LedName.Clear()
                                        Array_Debit_VchNumber.Clear()
                                        Array_Debit_Value.Clear()
                                        Array_CC_Debit_CostCategory.Clear()
                                        Array_CC_Debit_CostCentre.Clear()
                                        Array_CC_Debit_Value.Clear()
                                        CC_Debits = 0.0

                                    End If

                                End If

                            Next

                        Else
                        End If

                        ' Credit checking
                        If Array_Credit_Slno.Contains(Check_Credit_SLNo) Then
                            ' This mirrors the debit check, using Check_Credit_LedName from an
                            ' earlier credit row.
                            For i5 = 0 To Array_Credit_Slno.Count - 1
                                If Check_Credit_SLNo = Array_Credit_Slno(i5).ToString Then
                                    If Array_Credit_LedName.Contains(Check_Credit_LedName) Then
                                    Else
                                        CCCredit_Check = 0.0
                                        Array_Credit_Slno.Clear()
                                        Array_Credit_LedName.Clear()
                                        Array_Credit_VchNumber.Clear()
                                        Array_Credit_Value.Clear()
                                        Array_CC_Credit_CostCategory.Clear()
                                        Array_CC_Credit_CostCentre.Clear()
                                        Array_CC_Credit_Value.Clear()
                                        CC_Credits3 = 0.0

                                    End If

                                End If

                            Next

                        Else
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        If dtPreview.Rows(rw)("Date").ToString <> "" Then
                            ' The parsed date is rebuilt from year, month and day to drop any time
                            ' part, then written in SystemDateFormat. If the conversion throws,
                            ' the TrDate cell stays empty.
                            Dim TR_Date As Date = GlobalFunctions.CurrentDate_For_Date_format(dtPreview.Rows(rw)("Date").ToString)
                            Dim ed_Date As Date = New Date(TR_Date.Year, TR_Date.Month, TR_Date.Day).Date

                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("TrDate").Value =
                                ed_Date.ToString(SystemDateFormat)
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        ' A blank LedgerName skips the ledger cell and leaves both check ledger
                        ' names as they were, because the debit and credit tests that refresh them
                        ' sit inside this If.
                        If dtPreview.Rows(rw)("LedgerName").ToString <> "" Then

                            ' rb_LoadTallyData is read again for every row, so a change made to it
                            ' inside this loop affects only the rows that come after it.
                            If frm_PreviewFrm.rb_LoadTallyData.Checked = True Then
                                If frm_PreviewFrm.ListofLedgers.Contains(dtPreview.Rows(rw)("LedgerName").ToString) Then
                                    frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("Led_Name").Value = dtPreview.Rows(rw)("LedgerName").ToString
                                Else
                                    ' This message is shown once for every row whose ledger is not
                                    ' in ListofLedgers, and the preview is switched to manual. The
                                    ' ledger name is still written.
                                    MessageBox.Show("Ledgers not available in Tally. Please make sure the ledgers are created.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    frm_PreviewFrm.rb_Manual.Checked = True
                                    frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("Led_Name").Value = dtPreview.Rows(rw)("LedgerName").ToString
                                End If
                            Else
                                frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("Led_Name").Value = dtPreview.Rows(rw)("LedgerName").ToString

                            End If
                            ' An empty or non-numeric Debit throws here. The Catch then also skips
                            ' the credit test below, so neither check ledger name is refreshed
                            ' from this row.
                            Dim DebitValue As Double = Convert.ToDouble(dtPreview.Rows(rw)("Debit").ToString)
                            ' A zero debit leaves Check_Debit_LedName unchanged, so a credit-only
                            ' row does not move the ledger used for debit matching.
                            If DebitValue = 0.0 Or DebitValue = 0 Then
                            Else
                                Check_Debit_LedName = dtPreview.Rows(rw)("LedgerName").ToString


                            End If

                            ' A row that carries both a debit and a credit sets both check ledger
                            ' names to this row's ledger.
                            Dim CreditValue As Double = Convert.ToDouble(dtPreview.Rows(rw)("Credit").ToString)
                            If CreditValue = 0.0 Or CreditValue = 0 Then
                            Else

                                Check_Credit_LedName = dtPreview.Rows(rw)("LedgerName").ToString
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(rw)("VchType").ToString <> "" Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("VchType").Value = dtPreview.Rows(rw)("VchType").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        ' A blank VchNumber keeps both check voucher numbers from the previous
                        ' row, so this row is matched as part of that voucher and written with no
                        ' voucher number of its own.
                        If dtPreview.Rows(rw)("VchNumber").ToString <> "" Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("VchNumber").Value = dtPreview.Rows(rw)("VchNumber").ToString
                            Check_Debit_VchNumber = dtPreview.Rows(rw)("VchNumber").ToString

                            Check_Credit_VchNumber = dtPreview.Rows(rw)("VchNumber").ToString

                        End If
                    Catch ex As Exception

                    End Try

                    ' These are reset for every row. They stay empty unless the loop below finds
                    ' an earlier line with this ledger, and that is how the merge test further
                    ' down tells a repeat from a new line.
                    Dim Ary_DL_DR_Slno As String = ""
                    Dim Ary_DL_DR_Led As String = ""
                    Dim Ary_DL_DR_VchNumber As String = ""
                    Dim Ary_DL_DR_Amount As Double = 0.0

                    Try
                        ' Ledger debits are handled only when Debit converts to a non-zero number.
                        ' An empty or non-numeric cell throws, and the Debit cell of this grid row
                        ' stays blank.
                        Dim DebitValue As Double = Convert.ToDouble(dtPreview.Rows(rw)("Debit").ToString)
                        If DebitValue = 0.0 Or DebitValue = 0 Then
                        Else

                            Try
                                ' Each Contains tests its own list, so serial, ledger and voucher
                                ' number need not share one index; the loop below then picks
                                ' entries by ledger name alone. If this row's LedgerName is blank,
                                ' Check_Debit_LedName still holds the ledger of an earlier debit
                                ' row.
                                If Array_Debit_Slno.Contains(Check_Debit_SLNo) And Array_Debit_LedName.Contains(Check_Debit_LedName) And Array_Debit_VchNumber.Contains(Check_Debit_VchNumber) Then
                                    ' Every index whose ledger matches gets this row's debit
                                    ' added, and the last match decides the amount and grid row
                                    ' used below. When the list holds one entry per ledger, there
                                    ' is exactly one match.
                                    For ij = 0 To Array_Debit_LedName.Count - 1
                                        If Check_Debit_LedName = Array_Debit_LedName(ij).ToString Then

                                            Ary_DL_DR_Slno = Check_Debit_SLNo
                                            Ary_DL_DR_Led = Check_Debit_LedName
                                            Ary_DL_DR_VchNumber = Check_Debit_VchNumber
                                            ' The amount taken here is the running total stored
                                            ' before this row's debit is added, so adding the
                                            ' row's debit once more below gives the new total.
                                            Ary_DL_DR_Amount = Convert.ToDouble(Array_Debit_Value(ij).ToString)

                                            Try
                                                Dim Debitamount As Double = Convert.ToDouble(dtPreview.Rows(rw)("Debit").ToString)
                                                Dim TotalAddDebit As Double = Ary_DL_DR_Amount + Debitamount
                                                ' RemoveAt followed by Insert at the same index
                                                ' replaces the running total in place.
                                                ' Array_Debit_Value therefore stays aligned with the
                                                ' ledger-name list it is searched by.
                                                Array_Debit_Value.RemoveAt(ij)
                                                Array_Debit_Value.Insert(ij, TotalAddDebit)
                                            Catch ex As Exception

                                            End Try

                                            ' This is the grid row of the earlier line with this
                                            ' ledger. The String from ToString converts to Integer
                                            ' here only because Option Strict is off.
                                            DebitRowindex = Array_Debit_Rowposition(ij).ToString
                                        End If


                                    Next


                                End If

                                ' The three Ary_DL_DR_ values are filled only when the loop above
                                ' found an earlier line with this ledger, so passing this test
                                ' means the row is merged. Example: row 3 debits Sales 100 and row
                                ' 5 debits Sales 50 in one voucher. Row 5 shows 150 and row 3 is
                                ' queued for removal, leaving one Sales line.
                                If Ary_DL_DR_Slno = Check_Debit_SLNo And Ary_DL_DR_Led = Check_Debit_LedName And Ary_DL_DR_VchNumber = Check_Debit_VchNumber Then
                                    ' The new total is shown on the current row, the latest line
                                    ' of that ledger. The earlier row, which holds only a partial
                                    ' total, is the one queued for removal.
                                    Dim Debitamount As Double = Convert.ToDouble(dtPreview.Rows(rw)("Debit").ToString)
                                    Debits = Ary_DL_DR_Amount + Debitamount
                                    frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("Debit").Value = Debits
                                    ' A row index already in the list is not queued twice. Instead
                                    ' the sum of Row2AddForDeletion4Dr, Row2AddForDeletion4Cr and
                                    ' the earlier row is queued. Example: two debit row positions,
                                    ' one credit row position and row 3 already queued give 2 + 1
                                    ' + 3 = 6.
                                    If Array_Rowtoremove.Contains(DebitRowindex) Then
                                        Array_Rowtoremove.Add(Row2AddForDeletion4Dr + Row2AddForDeletion4Cr + DebitRowindex)

                                    Else
                                        Array_Rowtoremove.Add(DebitRowindex)
                                    End If
                                Else
                                    ' For a new debit line of this voucher, the row's serial,
                                    ' ledger, voucher number, amount and grid row are appended at
                                    ' the same index in the parallel lists.
                                    If DebitValue = 0.0 Or DebitValue = 0 Then
                                    Else

                                        frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("Debit").Value =
                                        Convert.ToDouble(dtPreview.Rows(rw)("Debit").ToString)


                                        ' V_OLDSLNO is assigned only here, when a new debit line
                                        ' is recorded. The reset at the top of the loop therefore
                                        ' compares against the serial of the last new debit line,
                                        ' not of the previous row.
                                        V_OLDSLNO = dtPreview.Rows(rw)("SlNo").ToString
                                        Array_Debit_Slno.Add(V_OLDSLNO)

                                        Led_Name = dtPreview.Rows(rw)("LedgerName").ToString
                                        Array_Debit_LedName.Add(Led_Name)

                                        VchNumber = dtPreview.Rows(rw)("VchNumber").ToString
                                        Array_Debit_VchNumber.Add(VchNumber)
                                        ' The amount is read back from the grid cell just written,
                                        ' so the stored total starts from the same Double shown in
                                        ' the row.
                                        Debits = Convert.ToDouble(frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("Debit").Value)
                                        Array_Debit_Value.Add(Debits)
                                        ' The grid row is stored as well, so a later row with the
                                        ' same ledger in this voucher can find this row and queue
                                        ' it for removal.
                                        Array_Debit_Rowposition.Add(rw)
                                        DebitRowindex = 1
                                        CC_Debits2 = 0.0

                                    End If

                                End If

                                CreditRowindex = CreditRowindex + 1


                            Catch ex As Exception

                            End Try

                        End If
                    Catch ex As Exception

                    End Try

                    Dim Ary_DL_Cr_Slno As String = ""
                    Dim Ary_DL_Cr_Led As String = ""
                    Dim Ary_DL_Cr_VchNumber As String = ""
                    Dim Ary_DL_Cr_Amount As Double = 0.0

                    ' Credits repeat the debit logic with the credit lists, the credit check
                    ' values and V_OLDSLNO2. An empty or non-numeric Credit throws here and leaves
                    ' the Credit cell of this row blank.
                    Try
                        Dim CreditValue As Double = Convert.ToDouble(dtPreview.Rows(rw)("Credit").ToString)
                        If CreditValue = 0.0 Or CreditValue = 0 Then
                        Else

                            Try
                                ' As for debits, the three Contains tests are independent. A match
                                ' only needs the serial, the ledger and the voucher number each to
                                ' appear somewhere in their own list.
                                If Array_Credit_Slno.Contains(Check_Credit_SLNo) And Array_Credit_LedName.Contains(Check_Credit_LedName) And Array_Credit_VchNumber.Contains(Check_Credit_VchNumber) Then
                                    For ij = 0 To Array_Credit_LedName.Count - 1
                                        ' Each index whose ledger matches has this row's credit
                                        ' added in place, and the last match sets the amount and
                                        ' the grid row used for the merge test.
                                        If Check_Credit_LedName = Array_Credit_LedName(ij).ToString Then
                                            Ary_DL_Cr_Slno = Check_Credit_SLNo
                                            Ary_DL_Cr_Led = Check_Credit_LedName
                                            Ary_DL_Cr_VchNumber = Check_Credit_VchNumber
                                            Ary_DL_Cr_Amount = Convert.ToDouble(Array_Credit_Value(ij).ToString)

                                            Try
                                                Dim Creditamount As Double = Convert.ToDouble(dtPreview.Rows(rw)("Credit").ToString)
                                                Dim TotalAddCredit As Double = Ary_DL_Cr_Amount + Creditamount
                                                Array_Credit_Value.RemoveAt(ij)
                                                Array_Credit_Value.Insert(ij, TotalAddCredit)
                                            Catch ex As Exception

                                            End Try

                                            ' CreditRowindex becomes the grid row of the earlier
                                            ' credit line, which is the row queued if the merge
                                            ' test below passes.
                                            CreditRowindex = Array_Credit_Rowposition(ij).ToString
                                        End If


                                    Next


                                End If

                                ' Credit merging follows the debit rule. Example: ledger Tax is
                                ' credited 40 on row 4 and 60 on row 6 of one voucher. Row 6 shows
                                ' 100 and row 4 is queued for removal.
                                If Ary_DL_Cr_Slno = Check_Credit_SLNo And Ary_DL_Cr_Led = Check_Credit_LedName And Ary_DL_Cr_VchNumber = Check_Credit_VchNumber Then
                                    Dim Creditamount As Double = Convert.ToDouble(dtPreview.Rows(rw)("Credit").ToString)
                                    ' CCCredit_Check becomes the stored total plus this row's
                                    ' credit, and that sum is shown on the current row rather than
                                    ' on the earlier one.
                                    CCCredit_Check = Ary_DL_Cr_Amount + Creditamount
                                    frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("Credit").Value = CCCredit_Check

                                    ' The same rule as for debits keeps a row from being queued
                                    ' twice: when the earlier row is already in the list, the sum
                                    ' of the two counters and that row is queued instead.
                                    If Array_Rowtoremove.Contains(CreditRowindex) Then
                                        Array_Rowtoremove.Add(Row2AddForDeletion4Dr + Row2AddForDeletion4Cr + CreditRowindex)

                                    Else
                                        Array_Rowtoremove.Add(CreditRowindex)
                                    End If

                                Else
                                    If CreditValue = 0.0 Or CreditValue = 0 Then
                                    Else

                                        frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("Credit").Value =
                                        Convert.ToDouble(dtPreview.Rows(rw)("Credit").ToString)
                                        ' V_OLDSLNO2 is set only here, so the credit reset
                                        ' compares against the serial of the last new credit line.
                                        V_OLDSLNO2 = dtPreview.Rows(rw)("SlNo").ToString
                                        Array_Credit_Slno.Add(V_OLDSLNO2)

                                        Led_Name2 = dtPreview.Rows(rw)("LedgerName").ToString
                                        Array_Credit_LedName.Add(Led_Name2)

                                        VchNumber2 = dtPreview.Rows(rw)("VchNumber").ToString
                                        Array_Credit_VchNumber.Add(VchNumber2)
                                        ' As for debits, the stored starting total is read back
                                        ' from the Credit cell that was just written.
                                        CCCredit_Check = Convert.ToDouble(frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("Credit").Value)

                                        Array_Credit_Value.Add(CCCredit_Check)
                                        ' This row becomes the credit line that later rows of the
                                        ' same ledger and voucher fold into.
                                        Array_Credit_Rowposition.Add(rw)
                                        CreditRowindex = 1
                                        CCCredit_Check2 = 0.0

                                    End If
                                End If
                                DebitRowindex = DebitRowindex + 1


                            Catch ex As Exception
                            End Try
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        ' Narration is copied even when empty, writing an empty string into the
                        ' cell. A missing column throws and leaves the cell as it was.
                        Dim Narration As String = dtPreview.Rows(rw)("Narration").ToString
                        frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("Narration").Value = Narration

                    Catch ex As Exception

                    End Try
                    Try
                        ' LedgerWiseNarration is copied the same way, with no empty test, and a
                        ' missing column is skipped.
                        Dim LedgerWiseNarration As String = dtPreview.Rows(rw)("LedgerWiseNarration").ToString
                        frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("LedgerWiseNarration").Value = LedgerWiseNarration
                    Catch ex As Exception
                    End Try
                    'Value Date
                    Try
                        ' Value Date gets the same day-only conversion as Date. If the conversion
                        ' throws, ValueDate stays blank for this row.
                        If dtPreview.Rows(rw)("Value Date").ToString <> "" Then
                            Dim ValueDate As Date =
                                GlobalFunctions.CurrentDate_For_Date_format(dtPreview.Rows(rw)("Value Date").ToString)
                            Dim ed_ValueDate As Date = New Date(ValueDate.Year, ValueDate.Month, ValueDate.Day).Date

                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("ValueDate").Value =
                                ed_ValueDate.ToString(SystemDateFormat)
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        ' InvoiceNo goes into the SupplierInvoice column. An empty value leaves
                        ' that cell blank.
                        If dtPreview.Rows(rw)("InvoiceNo").ToString <> "" Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("SupplierInvoice").Value = dtPreview.Rows(rw)("InvoiceNo").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(rw)("Sales Ref No").ToString <> "" Then
                            ' Sales Ref No fills ReferenceNo here and SalesRefNo further down.
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("ReferenceNo").Value = dtPreview.Rows(rw)("Sales Ref No").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        ' In VB, comparing a String with Nothing treats Nothing as the empty
                        ' string, so this is the same test as <> "". DBNull.ToString gives an
                        ' empty string, so missing values are skipped. A missing column throws and
                        ' the field is skipped.
                        If dtPreview.Rows(rw)("Place Of Supply").ToString <> Nothing Then
                            ' Place Of Supply fills PlaceOfSupply here and is written again
                            ' further down with the same text, so the cell ends with this value
                            ' either way.
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("PlaceOfSupply").Value = dtPreview.Rows(rw)("Place Of Supply").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        ' Party Name goes into the PartyLedgerName column as text.
                        If dtPreview.Rows(rw)("Party Name").ToString <> Nothing Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("PartyLedgerName").Value = dtPreview.Rows(rw)("Party Name").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(rw)("Buyer Name").ToString <> Nothing Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("BuyerName").Value = dtPreview.Rows(rw)("Buyer Name").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' ValueDate is written a second time here from the same source and by the
                        ' same conversion, so the cell ends with the same text as after the first
                        ' block.
                        If dtPreview.Rows(rw)("Value Date").ToString <> Nothing Then
                            Dim ValueDate As Date = GlobalFunctions.CurrentDate_For_Date_format(dtPreview.Rows(rw)("Value Date").ToString)
                            Dim ed_ValueDate As Date = New Date(ValueDate.Year, ValueDate.Month, ValueDate.Day).Date
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("ValueDate").Value = ed_ValueDate.ToString(SystemDateFormat)
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("Sales Ref No").ToString <> Nothing Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("SalesRefNo").Value = dtPreview.Rows(rw)("Sales Ref No").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' Entered By is copied as text into EnteredBy.
                        If dtPreview.Rows(rw)("Entered By").ToString <> Nothing Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("EnteredBy").Value = dtPreview.Rows(rw)("Entered By").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' Inst No fills the ChequeNo column.
                        If dtPreview.Rows(rw)("Inst No").ToString <> Nothing Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("ChequeNo").Value = dtPreview.Rows(rw)("Inst No").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' Bill Due Date is cut to its date part like Date and shown in
                        ' SystemDateFormat. If the conversion throws, BillDueDate stays blank.
                        If dtPreview.Rows(rw)("Bill Due Date").ToString <> Nothing Then
                            Dim BillDueDate As Date = GlobalFunctions.CurrentDate_For_Date_format(dtPreview.Rows(rw)("Bill Due Date").ToString)
                            Dim ed_BillDueDate As Date = New Date(BillDueDate.Year, BillDueDate.Month, BillDueDate.Day).Date
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("BillDueDate").Value = ed_BillDueDate.ToString(SystemDateFormat)
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("GSTIN").ToString <> Nothing Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("GSTIN").Value = dtPreview.Rows(rw)("GSTIN").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("GST Registration Type").ToString <> Nothing Then
                            ' The target column is named GSTRegisterationType, and the name must
                            ' match the grid column exactly or the write throws and is skipped.
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("GSTRegisterationType").Value = dtPreview.Rows(rw)("GST Registration Type").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("PAN").ToString <> Nothing Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("PAN").Value = dtPreview.Rows(rw)("PAN").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("VAT TIN No").ToString <> Nothing Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("VATTINNo").Value = dtPreview.Rows(rw)("VAT TIN No").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("CST No").ToString <> Nothing Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("CSTNo").Value = dtPreview.Rows(rw)("CST No").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("Address1").ToString <> Nothing Then
                            ' Address1 fills the Address column. No other address line is read in
                            ' this loop.
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("Address").Value = dtPreview.Rows(rw)("Address1").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("Country").ToString <> Nothing Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("Country").Value = dtPreview.Rows(rw)("Country").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("State Name").ToString <> Nothing Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("StateName").Value = dtPreview.Rows(rw)("State Name").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("Place Of Supply").ToString <> Nothing Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("PlaceOfSupply").Value = dtPreview.Rows(rw)("Place Of Supply").ToString
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        If dtPreview.Rows(rw)("Cost Category").ToString <> Nothing Then
                            ' CCAvailable turns on the red headers for the four cost-centre
                            ' columns after the loop.
                            frm_PreviewFrm.CCAvailable = True
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("CostCategory").Value = dtPreview.Rows(rw)("Cost Category").ToString
                            ' The check values change only when the source cell is non-empty, so a
                            ' blank category keeps the previous row's for matching.
                            Check_CC_Debit_CostCategory = dtPreview.Rows(rw)("Cost Category").ToString

                            Check_CC_Credit_CostCategory = dtPreview.Rows(rw)("Cost Category").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("Cost Centre").ToString <> Nothing Then
                            ' A cost centre alone also turns on CCAvailable, even when the row has
                            ' no category.
                            frm_PreviewFrm.CCAvailable = True
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("CostCentre").Value = dtPreview.Rows(rw)("Cost Centre").ToString
                            Check_CC_Debit_CostCentre = dtPreview.Rows(rw)("Cost Centre").ToString
                            Check_CC_Credit_CostCentre = dtPreview.Rows(rw)("Cost Centre").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    'Cost Category Debits
                    Dim CC_COSTCATEGORY_Dr As String = ""
                    Dim CC_COSTCENTRE_Dr As String = ""
                    Dim CC_DL_DR_Amount As Double = 0.0

                    Try
                        ' A zero or empty CC Debit adds nothing and leaves the cell empty; an
                        ' empty value throws and is caught.
                        Dim CCDebitValue As Double = Convert.ToDouble(dtPreview.Rows(rw)("CC Debit").ToString)
                        If CCDebitValue = 0.0 Or CCDebitValue = 0 Then
                        Else

                            Try
                                ' Array_Debit_VchNumber is shared with the ledger debit lines, so
                                ' the voucher test passes once either kind of line for this
                                ' voucher was recorded.
                                If Array_Debit_VchNumber.Contains(Check_Debit_VchNumber) And Array_CC_Debit_CostCategory.Contains(Check_CC_Debit_CostCategory) And Array_CC_Debit_CostCentre.Contains(Check_CC_Debit_CostCentre) Then
                                    ' The loop matches on cost centre only; the category is tested
                                    ' just by the Contains above. Each matching index has this
                                    ' row's amount added, and the last match supplies
                                    ' CC_DL_DR_Amount.
                                    For ij = 0 To Array_CC_Debit_CostCentre.Count - 1
                                        If Check_CC_Debit_CostCentre = Array_CC_Debit_CostCentre(ij).ToString Then
                                            CC_COSTCATEGORY_Dr = Check_CC_Debit_CostCategory
                                            CC_COSTCENTRE_Dr = Check_CC_Debit_CostCentre
                                            CC_DL_DR_Amount = Convert.ToDouble(Array_CC_Debit_Value(ij).ToString)

                                            Try
                                                Dim CCDebitamount As Double = Convert.ToDouble(dtPreview.Rows(rw)("CC Debit").ToString)
                                                Dim TotalAddDebit As Double = CC_DL_DR_Amount + CCDebitamount
                                                Array_CC_Debit_Value.RemoveAt(ij)
                                                Array_CC_Debit_Value.Insert(ij, TotalAddDebit)
                                            Catch ex As Exception

                                            End Try

                                            DebitRowindex = Array_Debit_Rowposition(ij).ToString
                                        End If
                                    Next
                                End If


                                ' Ary_DL_DR_VchNumber is set only when this row's ledger debit
                                ' merged above, and the category and centre values only when the
                                ' loop found the same centre. So a cost-centre debit is summed
                                ' into an earlier one only on such rows. Otherwise it is recorded
                                ' as a new cost-centre line, even when category and centre repeat.
                                If Ary_DL_DR_VchNumber = Check_Debit_VchNumber And CC_COSTCATEGORY_Dr = Check_CC_Debit_CostCategory And CC_COSTCENTRE_Dr = Check_CC_Debit_CostCentre Then
                                    Dim CCDebitamount As Double = Convert.ToDouble(dtPreview.Rows(rw)("CC Debit").ToString)
                                    ' Example: an earlier line of this voucher recorded category
                                    ' Staff, centre North and 20. This row repeats Staff and North
                                    ' with 30 and also merges its ledger debit, so CCDebit shows
                                    ' 50.
                                    CC_Debits = CC_DL_DR_Amount + CCDebitamount
                                    frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("CCDebit").Value = CC_Debits

                                    ' The row saved in CC_OldValue by the last new cost-centre
                                    ' line is removed from Ary_Row2DeleteInCC, and this row is
                                    ' added once. CC_OldValue is not moved here, so a following
                                    ' merge removes nothing. Example: A new, then B merged, then C
                                    ' merged leaves B and C in the list.
                                    Ary_Row2DeleteInCC.Remove(CC_OldValue)
                                    Dim CheckRemove As Integer = rw
                                    If Ary_Row2DeleteInCC.Contains(CheckRemove) Then
                                    Else
                                        ' The Contains test keeps rw from being listed twice when
                                        ' a row merges both a cost-centre debit and a cost-centre
                                        ' credit.
                                        Ary_Row2DeleteInCC.Add(rw)
                                    End If

                                Else
                                    If CCDebitValue = 0.0 Or CCDebitValue = 0 Then
                                    Else

                                        ' CC Debit is stored as a number here, so the cell holds a
                                        ' Double and not the source text.
                                        frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("CCDebit").Value =
                                        Convert.ToDouble(dtPreview.Rows(rw)("CC Debit").ToString)


                                        VchNumber = dtPreview.Rows(rw)("VchNumber").ToString
                                        Array_Debit_VchNumber.Add(VchNumber)

                                        CC_Credits = dtPreview.Rows(rw)("Cost Category").ToString
                                        ' Category and centre are taken from this row's own cells,
                                        ' not from the check values. A blank category is therefore
                                        ' recorded as an empty string, even though matching used
                                        ' the previous row's category. Example: Staff on the row
                                        ' above and a blank here stores "" in the list.
                                        Array_CC_Debit_CostCategory.Add(CC_Credits)

                                        CC_CostCentre4 = dtPreview.Rows(rw)("Cost Centre").ToString
                                        Array_CC_Debit_CostCentre.Add(CC_CostCentre4)

                                        CC_Debits = Convert.ToDouble(frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("CCDebit").Value)
                                        Array_CC_Debit_Value.Add(CC_Debits)
                                        ' The row also goes into Array_Debit_Rowposition, so that
                                        ' list, and Row2AddForDeletion4Dr taken from its count,
                                        ' include both ledger and cost-centre debit lines of the
                                        ' voucher.
                                        Array_Debit_Rowposition.Add(rw)
                                        DebitRowindex = 1
                                        CC_Debits2 = 0.0

                                        ' A new cost-centre line records its own row, and
                                        ' CC_OldValue remembers it so that a later merge can take
                                        ' its place.
                                        Ary_Row2DeleteInCC.Add(rw)
                                        CC_OldValue = rw
                                    End If
                                End If

                                CreditRowindex = CreditRowindex + 1


                            Catch ex As Exception
                            End Try
                        End If
                    Catch ex As Exception

                    End Try

                    Dim CC_COSTCATEGORY_Cr As String = ""
                    Dim CC_COSTCENTRE_Cr As String = ""
                    Dim CC_DL_Cr_Amount As Double = 0.0

                    Try
                        ' Cost-centre credits follow the debit logic with the credit lists. A
                        ' zero, empty or non-numeric CC Credit leaves CCCredit blank for this row.
                        Dim CCCreditValue As Double = Convert.ToDouble(dtPreview.Rows(rw)("CC Credit").ToString)
                        If CCCreditValue = 0.0 Or CCCreditValue = 0 Then
                        Else

                            Try
                                ' Array_Credit_VchNumber is shared with the ledger credit lines,
                                ' as on the debit side, so either kind of recorded credit line
                                ' satisfies the voucher test.
                                If Array_Credit_VchNumber.Contains(Check_Credit_VchNumber) And Array_CC_Credit_CostCategory.Contains(Check_CC_Credit_CostCategory) And Array_CC_Credit_CostCentre.Contains(Check_CC_Credit_CostCentre) Then
                                    For ij = 0 To Array_CC_Credit_CostCentre.Count - 1
                                        If Check_CC_Credit_CostCentre = Array_CC_Credit_CostCentre(ij).ToString Then
                                            CC_COSTCATEGORY_Cr = Check_CC_Credit_CostCategory
                                            CC_COSTCENTRE_Cr = Check_CC_Credit_CostCentre
                                            CC_DL_Cr_Amount = Convert.ToDouble(Array_CC_Credit_Value(ij).ToString)

                                            Try
                                                Dim CCcreditamount As Double = Convert.ToDouble(dtPreview.Rows(rw)("CC Credit").ToString)
                                                Dim TotalAddcredit As Double = CC_DL_Cr_Amount + CCcreditamount
                                                Array_CC_Credit_Value.RemoveAt(ij)
                                                Array_CC_Credit_Value.Insert(ij, TotalAddcredit)
                                            Catch ex As Exception

                                            End Try

                                            CreditRowindex = Array_Credit_Rowposition(ij).ToString
                                        End If

                                    Next
                                End If


                                ' On the credit side, Ary_DL_Cr_VchNumber is likewise set only by
                                ' a merged ledger credit on this row. The same swap in
                                ' Ary_Row2DeleteInCC follows.
                                If Ary_DL_Cr_VchNumber = Check_Credit_VchNumber And CC_COSTCATEGORY_Cr = Check_CC_Credit_CostCategory And CC_COSTCENTRE_Cr = Check_CC_Credit_CostCentre Then
                                    Dim CCcreditamount As Double = Convert.ToDouble(dtPreview.Rows(rw)("CC Credit").ToString)
                                    ' CC_Credits3 becomes the earlier stored total plus this row's
                                    ' CC Credit.
                                    CC_Credits3 = CC_DL_Cr_Amount + CCcreditamount
                                    frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("CCCredit").Value = CC_Credits3


                                    ' CC_OldValue is shared with the debit side, so this removes
                                    ' the row saved by the last new cost-centre line of either
                                    ' side, whichever came last.
                                    Ary_Row2DeleteInCC.Remove(CC_OldValue)
                                    Dim CheckRemove As Integer = rw
                                    If Ary_Row2DeleteInCC.Contains(CheckRemove) Then
                                    Else
                                        Ary_Row2DeleteInCC.Add(rw)
                                    End If

                                Else
                                    If CCCreditValue = 0.0 Or CCCreditValue = 0 Then
                                    Else

                                        frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("CCCredit").Value =
                                        Convert.ToDouble(dtPreview.Rows(rw)("CC Credit").ToString)

                                        VchNumber2 = dtPreview.Rows(rw)("VchNumber").ToString
                                        Array_Credit_VchNumber.Add(VchNumber2)


                                        CCName4 = dtPreview.Rows(rw)("Cost Category").ToString
                                        ' As for debits, category and centre come from the row's
                                        ' own cells, so a blank one is recorded as an empty
                                        ' string.
                                        Array_CC_Credit_CostCategory.Add(CCName4)

                                        CCDate4 = dtPreview.Rows(rw)("Cost Centre").ToString
                                        Array_CC_Credit_CostCentre.Add(CCDate4)

                                        CC_Credits3 = Convert.ToDouble(frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("CCCredit").Value)
                                        Array_CC_Credit_Value.Add(CC_Credits3)

                                        ' The row joins Array_Credit_Rowposition, so
                                        ' Row2AddForDeletion4Cr counts cost-centre credit lines as
                                        ' well as ledger credit lines.
                                        Array_Credit_Rowposition.Add(rw)

                                        DebitRowindex = 1
                                        CC_Debits2 = 0.0
                                        Ary_Row2DeleteInCC.Add(rw)
                                        CC_OldValue = rw
                                    End If
                                End If
                                DebitRowindex = DebitRowindex + 1

                            Catch ex As Exception
                            End Try
                        End If
                    Catch ex As Exception

                    End Try

                    ' Bill Wise Details
                    Try
                        If dtPreview.Rows(rw)("Bill Type").ToString <> Nothing Then
                            ' BWAvailable turns on the red headers for the bill-wise columns.
                            ' These values are copied as text.
                            frm_PreviewFrm.BWAvailable = True
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("BillType").Value =
                                dtPreview.Rows(rw)("Bill Type").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("Ref Name").ToString <> Nothing Then
                            ' Any non-empty one of Bill Type, Ref Name, Credit Period, BW Debit or
                            ' BW Credit turns on BWAvailable.
                            frm_PreviewFrm.BWAvailable = True
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("RefName").Value =
                                dtPreview.Rows(rw)("Ref Name").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("Credit Period").ToString <> Nothing Then
                            frm_PreviewFrm.BWAvailable = True
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("CreditPeriod").Value =
                                dtPreview.Rows(rw)("Credit Period").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' BW Debit and BW Credit keep their source text. Unlike Debit and Credit,
                        ' no number conversion or zero test is applied, so "0" shows as 0.
                        If dtPreview.Rows(rw)("BW Debit").ToString <> Nothing Then
                            frm_PreviewFrm.BWAvailable = True
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("BWDebit").Value =
                                dtPreview.Rows(rw)("BW Debit").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("BW Credit").ToString <> Nothing Then
                            frm_PreviewFrm.BWAvailable = True
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("BWCredit").Value =
                                dtPreview.Rows(rw)("BW Credit").ToString
                        End If
                    Catch ex As Exception

                    End Try

                    'Inventory part
                    Try
                        If dtPreview.Rows(rw)("Item Name").ToString <> Nothing Then
                            ' InventoriesAvailable turns on the red inventory headers. Godown also
                            ' sets it, but Godown is not among the columns marked red.
                            frm_PreviewFrm.InventoriesAvailable = True
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("ItemName").Value =
                                dtPreview.Rows(rw)("Item Name").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("Quantity").ToString <> Nothing Then
                            frm_PreviewFrm.InventoriesAvailable = True
                            ' Quantity and Rate are copied as text with no conversion, so whatever
                            ' format the source used reaches the grid unchanged.
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("Quantity").Value =
                                dtPreview.Rows(rw)("Quantity").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("UOM").ToString <> Nothing Then
                            frm_PreviewFrm.InventoriesAvailable = True
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("UOM").Value = dtPreview.Rows(rw)("UOM").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("Rate").ToString <> Nothing Then
                            frm_PreviewFrm.InventoriesAvailable = True
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("Rate").Value = dtPreview.Rows(rw)("Rate").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("Ledger Item").ToString <> Nothing Then
                            frm_PreviewFrm.InventoriesAvailable = True
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("LedgerItem").Value =
                                dtPreview.Rows(rw)("Ledger Item").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("Godown").ToString <> Nothing Then
                            frm_PreviewFrm.InventoriesAvailable = True
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("Godown").Value = dtPreview.Rows(rw)("Godown").ToString
                        End If
                    Catch ex As Exception
                    End Try

                    ProgressBar1.Value = rw

                    UpdatePBar()
                Next

                Try
                    ' Sorting ascending and removing from the end means each RemoveAt only shifts
                    ' rows that were already handled. Example: queued rows 2 and 5 are removed as
                    ' 5, then 2. Removing 2 first would move the intended row 5 to index 4. If an
                    ' index is past the current row count, RemoveAt throws and the Catch ends the
                    ' loop, so the lower queued rows stay in the grid.
                    Array_Rowtoremove.Sort()

                    For AddRowtoRemove As Integer = Array_Rowtoremove.Count - 1 To 0 Step -1
                        ' Each entry is boxed in the ArrayList, and CInt turns it back into the
                        ' Integer index RemoveAt needs.
                        frm_PreviewFrm.dgv_PreviewData.Rows.RemoveAt(CInt(Array_Rowtoremove(AddRowtoRemove)))
                    Next
                Catch ex As Exception

                End Try
                ' Below code added to show column header as red
                Try
                    ' Red header text marks the columns a voucher needs. These eight are always
                    ' marked; the groups below are marked only when some row filled them.
                    Dim SLNO_Col = frm_PreviewFrm.dgv_PreviewData.Columns("SlNo")
                    ' If a column name is missing, its lookup fails and the Catch skips every
                    ' header after it in this block. The order of these lines therefore decides
                    ' which headers still turn red.
                    SLNO_Col.HeaderCell.Style.ForeColor = Color.Red
                    Dim Tr_Date = frm_PreviewFrm.dgv_PreviewData.Columns("TrDate")
                    Tr_Date.HeaderCell.Style.ForeColor = Color.Red
                    Dim VchType = frm_PreviewFrm.dgv_PreviewData.Columns("VchType")
                    VchType.HeaderCell.Style.ForeColor = Color.Red
                    Dim VchNumber_Col = frm_PreviewFrm.dgv_PreviewData.Columns("VchNumber")
                    VchNumber_Col.HeaderCell.Style.ForeColor = Color.Red
                    Dim Debit = frm_PreviewFrm.dgv_PreviewData.Columns("Debit")
                    Debit.HeaderCell.Style.ForeColor = Color.Red
                    Dim Credit = frm_PreviewFrm.dgv_PreviewData.Columns("Credit")
                    Credit.HeaderCell.Style.ForeColor = Color.Red
                    Dim TransType = frm_PreviewFrm.dgv_PreviewData.Columns("TransType")
                    TransType.HeaderCell.Style.ForeColor = Color.Red
                    Dim LedgerName = frm_PreviewFrm.dgv_PreviewData.Columns("LedgerName")
                    LedgerName.HeaderCell.Style.ForeColor = Color.Red
                Catch ex As Exception

                End Try
                Try
                    ' Cost-centre headers turn red only if at least one row had a category, a
                    ' centre or a cost-centre amount.
                    If frm_PreviewFrm.CCAvailable = True Then
                        Dim CostCategory = frm_PreviewFrm.dgv_PreviewData.Columns("CostCategory")
                        CostCategory.HeaderCell.Style.ForeColor = Color.Red
                        Dim CostCentre = frm_PreviewFrm.dgv_PreviewData.Columns("CostCentre")
                        CostCentre.HeaderCell.Style.ForeColor = Color.Red
                        Dim CCDebit = frm_PreviewFrm.dgv_PreviewData.Columns("CCDebit")
                        CCDebit.HeaderCell.Style.ForeColor = Color.Red
                        Dim CCCredit = frm_PreviewFrm.dgv_PreviewData.Columns("CCCredit")
                        CCCredit.HeaderCell.Style.ForeColor = Color.Red

                    Else
                    End If
                Catch ex As Exception

                End Try
                Try
                    ' Bill-wise headers turn red only if some row filled one of the bill-wise
                    ' fields during the loop.
                    If frm_PreviewFrm.BWAvailable = True Then
                        Dim BillType = frm_PreviewFrm.dgv_PreviewData.Columns("BillType")
                        BillType.HeaderCell.Style.ForeColor = Color.Red
                        Dim RefName = frm_PreviewFrm.dgv_PreviewData.Columns("RefName")
                        RefName.HeaderCell.Style.ForeColor = Color.Red
                        Dim BWDebit = frm_PreviewFrm.dgv_PreviewData.Columns("BWDebit")
                        BWDebit.HeaderCell.Style.ForeColor = Color.Red
                        Dim BWCredit = frm_PreviewFrm.dgv_PreviewData.Columns("BWCredit")
                        BWCredit.HeaderCell.Style.ForeColor = Color.Red
                        Dim CreditPeriod = frm_PreviewFrm.dgv_PreviewData.Columns("CreditPeriod")
                        CreditPeriod.HeaderCell.Style.ForeColor = Color.Red
                    Else
                    End If
                Catch ex As Exception

                End Try
                Try
                    ' Inventory headers turn red only if InventoriesAvailable was set during the
                    ' fill loop.
                    If frm_PreviewFrm.InventoriesAvailable = True Then
                        Dim ItemName = frm_PreviewFrm.dgv_PreviewData.Columns("ItemName")
                        ItemName.HeaderCell.Style.ForeColor = Color.Red
                        Dim Rate = frm_PreviewFrm.dgv_PreviewData.Columns("Rate")
                        Rate.HeaderCell.Style.ForeColor = Color.Red
                        Dim Quantity = frm_PreviewFrm.dgv_PreviewData.Columns("Quantity")
                        Quantity.HeaderCell.Style.ForeColor = Color.Red
                        Dim UOM = frm_PreviewFrm.dgv_PreviewData.Columns("UOM")
                        UOM.HeaderCell.Style.ForeColor = Color.Red
                        Dim LedgerItem = frm_PreviewFrm.dgv_PreviewData.Columns("LedgerItem")
                        LedgerItem.HeaderCell.Style.ForeColor = Color.Red
                    Else
                    End If
                Catch ex As Exception

                End Try

                ' The bar is hidden before Excel is touched and before the dialog opens, so it
                ' does not stay visible while the preview is up.
                ProgressBar1.Visible = False
                Try
                    ' Alerts and screen updating stay off while the header cells are rewritten.
                    ' They are turned back on after the preview dialog closes.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    ' Replace acts on the selection, so selecting row 1 limits the renaming to the
                    ' header row of the active sheet.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()

                    Try
                        ' xlWhole replaces only cells whose whole text is the token, so a longer
                        ' header that contains it stays as it is. MatchCase False also catches
                        ' other letter cases.
                        Globals.ThisAddIn.Application.Selection.Replace(What:="CostCategory", Replacement:="Cost Category",
                                                                LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Catch ex As Exception
                    End Try
                    Try
                        ' Each rename sits in its own Try, so a failed Replace skips only that
                        ' header and the other renames still run.
                        Globals.ThisAddIn.Application.Selection.Replace(What:="CostCentre", Replacement:="Cost Centre",
                                                                LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Catch ex As Exception
                    End Try
                    Try
                        Globals.ThisAddIn.Application.Selection.Replace(What:="CCDebit", Replacement:="CC Debit",
                                                                LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Catch ex As Exception
                    End Try
                    Try
                        Globals.ThisAddIn.Application.Selection.Replace(What:="CCCredit", Replacement:="CC Credit",
                                                                LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Catch ex As Exception
                    End Try

                    ' Widths are fitted after the renaming so the longer headers with spaces are
                    ' not cut off.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                    ' Selecting A1 drops the whole-row selection made for the renaming and leaves
                    ' one cell active.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try

                ' ShowDialog blocks until the preview closes. Only then are screen updating and
                ' alerts restored and closeform checked.
                frm_PreviewFrm.ShowDialog()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                ' closeform is checked only after ShowDialog returns. When it is set, this form
                ' closes, but the statements after End If still run, so the workbook is still
                ' saved and the working sheets are still deleted.
                If closeform = True Then
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Me.Close()
                End If
            Catch ex As Exception
            End Try
        ElseIf Chk_Services_TotalMultipleTransInSigleRow.Checked = False Then

            ' In this mode every source row keeps its own grid row, and nothing is queued for
            ' removal.
            Try
                ' The unmerged branch repeats the same entry checks, so both modes stop on the
                ' same cases before PreviewData runs.
                If rb_ImportBankStatement.Checked = True And txt_BrowsePath.Text = "" Then
                    MessageBox.Show("Please import the Sales format.", "T-CAAT", MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)
                    Exit Sub
                Else
                End If

                If TabControl1.SelectedTab.Name = "Input" Then
                    MessageBox.Show("Please click on convert data.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Exit Sub
                End If

                If TabControl1.SelectedTab.Name = "TabPage2" Then
                    If dgv_SalesData.Rows.Count = 0 Then
                        MessageBox.Show("No data available to preview.", "T-CAAT", MessageBoxButtons.OK,
                                        MessageBoxIcon.Information)
                        Exit Sub
                    End If

                End If

                Try
                    If Chk_ISOptional.Checked = True Then GlobalVariable1.IsOptionalValue = True
                Catch ex As Exception

                End Try

                PreviewData()
                If dtPreview.Rows.Count = 0 Then
                    MessageBox.Show("No data available. Please select correct options to preview vouchers", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                EndPrb()
                ProgressBar1.Visible = True
                ' The preview form is set up as in the merged mode: a new instance, the statistics
                ' grid, the shared data table, manual mode and then LedgerColforExcel.
                Dim frm_PreviewFrm As New Frm_PreviewServices
                frm_PreviewFrm.DataGridView1 = dgv_Statistics
                frm_PreviewFrm.Loadtallydata = False
                frm_PreviewFrm.dtpreviewdata = dtPreview
                frm_PreviewFrm.rb_Manual.Checked = True
                frm_PreviewFrm.LedgerColforExcel()
                Try
                    frm_PreviewFrm.txt_FileName.Text = txt_CompanyName.Text
                Catch ex As Exception

                End Try
                Dim I As Integer = 0
                I = 1
                ProgressBar1.Maximum = dtPreview.Rows.Count

                For i1 As Integer = 0 To dtPreview.Rows.Count - 1

                    frm_PreviewFrm.dgv_PreviewData.Rows.Add()
                Next


                Dim J As Integer = 0
                ' Nothing carries over between iterations here. Each dtPreview row writes only its
                ' own grid row, so the order of the source rows does not change what is shown.
                For rw = 0 To dtPreview.Rows.Count - 1
                    J = J + 1
                    Try
                        ' In this mode the SlNo cell shows the serial; the merged mode writes the
                        ' voucher number there.
                        If dtPreview.Rows(rw)("SlNo").ToString <> "" Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("SlNo").Value =
                                dtPreview.Rows(rw)("SlNo").ToString
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        If dtPreview.Rows(rw)("Date").ToString <> "" Then
                            ' Dates get the same day-only conversion and SystemDateFormat text as
                            ' in the merged mode.
                            Dim TR_Date As Date = GlobalFunctions.CurrentDate_For_Date_format(dtPreview.Rows(rw)("Date").ToString)
                            Dim ed_Date As Date = New Date(TR_Date.Year, TR_Date.Month, TR_Date.Day).Date

                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("TrDate").Value =
                                ed_Date.ToString(SystemDateFormat)
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        ' No check ledger name is kept in this mode, so the ledger test only
                        ' decides what goes into the Led_Name cell.
                        If dtPreview.Rows(rw)("LedgerName").ToString <> "" Then

                            ' This checks each ledger name as in the merged mode, and shows the
                            ' message once per missing ledger.
                            If frm_PreviewFrm.rb_LoadTallyData.Checked = True Then
                                If frm_PreviewFrm.ListofLedgers.Contains(dtPreview.Rows(rw)("LedgerName").ToString) Then
                                    frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("Led_Name").Value = dtPreview.Rows(rw)("LedgerName").ToString
                                Else
                                    MessageBox.Show("Ledgers not available in Tally. Please make sure the ledgers are created.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    frm_PreviewFrm.rb_Manual.Checked = True
                                    frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("Led_Name").Value = dtPreview.Rows(rw)("LedgerName").ToString
                                End If
                            Else
                                frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("Led_Name").Value = dtPreview.Rows(rw)("LedgerName").ToString

                            End If

                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(rw)("VchType").ToString <> "" Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("VchType").Value = dtPreview.Rows(rw)("VchType").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(rw)("VchNumber").ToString <> "" Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("VchNumber").Value = dtPreview.Rows(rw)("VchNumber").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        Dim DebitValue As Double = Convert.ToDouble(dtPreview.Rows(rw)("Debit").ToString <> "0")
                        If DebitValue = 0.0 Or DebitValue = 0 Then
                        Else
                            ' Only this conversion can fail on bad text. An empty or non-numeric
                            ' Debit throws here and leaves the Debit cell blank.
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("Debit").Value = Convert.ToDouble(dtPreview.Rows(rw)("Debit").ToString)
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        ' As for debits, CreditValue is 1 or 0 from the Boolean test, so only the
                        ' exact text "0" is skipped. "0.00" still writes 0 into the Credit cell,
                        ' and an empty text throws below and leaves the cell blank.
                        Dim CreditValue As Double = Convert.ToDouble(dtPreview.Rows(rw)("Credit").ToString <> "0")
                        If CreditValue = 0.0 Or CreditValue = 0 Then
                        Else
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("Credit").Value =
                            Convert.ToDouble(dtPreview.Rows(rw)("Credit").ToString)
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        Dim Narration As String = dtPreview.Rows(rw)("Narration").ToString
                        frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("Narration").Value = Narration

                    Catch ex As Exception

                    End Try
                    Try
                        Dim LedgerWiseNarration As String = dtPreview.Rows(rw)("LedgerWiseNarration").ToString
                        frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("LedgerWiseNarration").Value = LedgerWiseNarration
                    Catch ex As Exception
                    End Try
                    'Value Date
                    Try
                        If dtPreview.Rows(rw)("Value Date").ToString <> "" Then
                            Dim ValueDate As Date =
                                GlobalFunctions.CurrentDate_For_Date_format(dtPreview.Rows(rw)("Value Date").ToString)
                            Dim ed_ValueDate As Date = New Date(ValueDate.Year, ValueDate.Month, ValueDate.Day).Date

                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("ValueDate").Value =
                                ed_ValueDate.ToString(SystemDateFormat)
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(rw)("InvoiceNo").ToString <> "" Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("SupplierInvoice").Value = dtPreview.Rows(rw)("InvoiceNo").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(rw)("Sales Ref No").ToString <> "" Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("ReferenceNo").Value = dtPreview.Rows(rw)("Sales Ref No").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(rw)("Place Of Supply").ToString <> Nothing Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("PlaceOfSupply").Value = dtPreview.Rows(rw)("Place Of Supply").ToString
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        ' Only this mode fills TransType, and it copies the value even when empty.
                        ' A missing "Trans Type" column throws and is skipped.
                        frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("TransType").Value = dtPreview.Rows(rw)("Trans Type").ToString
                    Catch ex As Exception

                    End Try

                    Try
                        If dtPreview.Rows(rw)("Party Name").ToString <> Nothing Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("PartyLedgerName").Value = dtPreview.Rows(rw)("Party Name").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(rw)("Buyer Name").ToString <> Nothing Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("BuyerName").Value = dtPreview.Rows(rw)("Buyer Name").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("Value Date").ToString <> Nothing Then
                            Dim ValueDate As Date = GlobalFunctions.CurrentDate_For_Date_format(dtPreview.Rows(rw)("Value Date").ToString)
                            Dim ed_ValueDate As Date = New Date(ValueDate.Year, ValueDate.Month, ValueDate.Day).Date
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("ValueDate").Value = ed_ValueDate.ToString(SystemDateFormat)
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("Sales Ref No").ToString <> Nothing Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("SalesRefNo").Value = dtPreview.Rows(rw)("Sales Ref No").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("Entered By").ToString <> Nothing Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("EnteredBy").Value = dtPreview.Rows(rw)("Entered By").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("Inst No").ToString <> Nothing Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("ChequeNo").Value = dtPreview.Rows(rw)("Inst No").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("Bill Due Date").ToString <> Nothing Then
                            Dim BillDueDate As Date = GlobalFunctions.CurrentDate_For_Date_format(dtPreview.Rows(rw)("Bill Due Date").ToString)
                            Dim ed_BillDueDate As Date = New Date(BillDueDate.Year, BillDueDate.Month, BillDueDate.Day).Date
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("BillDueDate").Value = ed_BillDueDate.ToString(SystemDateFormat)
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("GSTIN").ToString <> Nothing Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("GSTIN").Value = dtPreview.Rows(rw)("GSTIN").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("GST Registration Type").ToString <> Nothing Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("GSTRegisterationType").Value = dtPreview.Rows(rw)("GST Registration Type").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("PAN").ToString <> Nothing Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("PAN").Value = dtPreview.Rows(rw)("PAN").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("VAT TIN No").ToString <> Nothing Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("VATTINNo").Value = dtPreview.Rows(rw)("VAT TIN No").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("CST No").ToString <> Nothing Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("CSTNo").Value = dtPreview.Rows(rw)("CST No").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("Address1").ToString <> Nothing Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("Address").Value = dtPreview.Rows(rw)("Address1").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("Country").ToString <> Nothing Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("Country").Value = dtPreview.Rows(rw)("Country").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("State Name").ToString <> Nothing Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("StateName").Value = dtPreview.Rows(rw)("State Name").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("Place Of Supply").ToString <> Nothing Then
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("PlaceOfSupply").Value = dtPreview.Rows(rw)("Place Of Supply").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    'Cost Category
                    Try
                        ' Cost category and centre are copied without touching any check value,
                        ' because this mode merges nothing.
                        If dtPreview.Rows(rw)("Cost Category").ToString <> Nothing Then
                            frm_PreviewFrm.CCAvailable = True
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("CostCategory").Value = dtPreview.Rows(rw)("Cost Category").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("Cost Centre").ToString <> Nothing Then
                            frm_PreviewFrm.CCAvailable = True
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("CostCentre").Value = dtPreview.Rows(rw)("Cost Centre").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        ' Here CC Debit and CC Credit are copied as text with no zero test, so a
                        ' "0" shows as 0. The merged mode stores them as numbers and leaves a zero
                        ' blank.
                        If dtPreview.Rows(rw)("CC Debit").ToString <> Nothing Then
                            frm_PreviewFrm.CCAvailable = True
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("CCDebit").Value = dtPreview.Rows(rw)("CC Debit").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(rw)("CC Credit").ToString <> Nothing Then
                            frm_PreviewFrm.CCAvailable = True
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("CCCredit").Value = dtPreview.Rows(rw)("CC Credit").ToString
                        End If
                    Catch ex As Exception

                    End Try

                    'Bill Wise Details
                    Try
                        ' Bill-wise fields are copied as text and turn on BWAvailable, exactly as
                        ' in the merged mode.
                        If dtPreview.Rows(rw)("Bill Type").ToString <> Nothing Then
                            frm_PreviewFrm.BWAvailable = True
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("BillType").Value = dtPreview.Rows(rw)("Bill Type").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("Ref Name").ToString <> Nothing Then
                            frm_PreviewFrm.BWAvailable = True
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("RefName").Value =
                                dtPreview.Rows(rw)("Ref Name").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("Credit Period").ToString <> Nothing Then
                            frm_PreviewFrm.BWAvailable = True
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("CreditPeriod").Value =
                                dtPreview.Rows(rw)("Credit Period").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("BW Debit").ToString <> Nothing Then
                            frm_PreviewFrm.BWAvailable = True
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("BWDebit").Value =
                                dtPreview.Rows(rw)("BW Debit").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("BW Credit").ToString <> Nothing Then
                            frm_PreviewFrm.BWAvailable = True
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("BWCredit").Value =
                                dtPreview.Rows(rw)("BW Credit").ToString
                        End If
                    Catch ex As Exception

                    End Try

                    'Inventory part
                    Try
                        ' Inventory fields likewise match the merged mode, and each one turns on
                        ' InventoriesAvailable when it is non-empty.
                        If dtPreview.Rows(rw)("Item Name").ToString <> Nothing Then
                            frm_PreviewFrm.InventoriesAvailable = True
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("ItemName").Value =
                                dtPreview.Rows(rw)("Item Name").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("Quantity").ToString <> Nothing Then
                            frm_PreviewFrm.InventoriesAvailable = True
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("Quantity").Value =
                                dtPreview.Rows(rw)("Quantity").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("UOM").ToString <> Nothing Then
                            frm_PreviewFrm.InventoriesAvailable = True
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("UOM").Value = dtPreview.Rows(rw)("UOM").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("Rate").ToString <> Nothing Then
                            frm_PreviewFrm.InventoriesAvailable = True
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("Rate").Value = dtPreview.Rows(rw)("Rate").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("Ledger Item").ToString <> Nothing Then
                            frm_PreviewFrm.InventoriesAvailable = True
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("LedgerItem").Value =
                                dtPreview.Rows(rw)("Ledger Item").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(rw)("Godown").ToString <> Nothing Then
                            frm_PreviewFrm.InventoriesAvailable = True
                            frm_PreviewFrm.dgv_PreviewData.Rows(rw).Cells("Godown").Value = dtPreview.Rows(rw)("Godown").ToString
                        End If
                    Catch ex As Exception
                    End Try

                    ' The bar follows the row index, which stays below the Maximum set from the
                    ' row count.
                    ProgressBar1.Value = rw

                    UpdatePBar()
                Next

                Try
                    ' The same eight headers as in the merged mode turn red here. TransType is
                    ' also the one column only this mode fills, from Trans Type.
                    Dim SLNO_Col = frm_PreviewFrm.dgv_PreviewData.Columns("SlNo")
                    SLNO_Col.HeaderCell.Style.ForeColor = Color.Red
                    Dim Tr_Date = frm_PreviewFrm.dgv_PreviewData.Columns("TrDate")
                    Tr_Date.HeaderCell.Style.ForeColor = Color.Red
                    Dim VchType = frm_PreviewFrm.dgv_PreviewData.Columns("VchType")
                    VchType.HeaderCell.Style.ForeColor = Color.Red
                    Dim VchNumber = frm_PreviewFrm.dgv_PreviewData.Columns("VchNumber")
                    VchNumber.HeaderCell.Style.ForeColor = Color.Red
                    Dim Debit = frm_PreviewFrm.dgv_PreviewData.Columns("Debit")
                    Debit.HeaderCell.Style.ForeColor = Color.Red
                    Dim Credit = frm_PreviewFrm.dgv_PreviewData.Columns("Credit")
                    Credit.HeaderCell.Style.ForeColor = Color.Red
                    Dim TransType = frm_PreviewFrm.dgv_PreviewData.Columns("TransType")
                    TransType.HeaderCell.Style.ForeColor = Color.Red
                    Dim LedgerName = frm_PreviewFrm.dgv_PreviewData.Columns("LedgerName")
                    LedgerName.HeaderCell.Style.ForeColor = Color.Red
                Catch ex As Exception

                End Try

                Try
                    ' In this mode CCAvailable is also set by any non-empty CC Debit or CC Credit
                    ' text, including "0".
                    If frm_PreviewFrm.CCAvailable = True Then
                        Dim CostCategory = frm_PreviewFrm.dgv_PreviewData.Columns("CostCategory")
                        CostCategory.HeaderCell.Style.ForeColor = Color.Red
                        Dim CostCentre = frm_PreviewFrm.dgv_PreviewData.Columns("CostCentre")
                        CostCentre.HeaderCell.Style.ForeColor = Color.Red
                        Dim CCDebit = frm_PreviewFrm.dgv_PreviewData.Columns("CCDebit")
                        CCDebit.HeaderCell.Style.ForeColor = Color.Red
                        Dim CCCredit = frm_PreviewFrm.dgv_PreviewData.Columns("CCCredit")
                        CCCredit.HeaderCell.Style.ForeColor = Color.Red

                    Else
                    End If
                Catch ex As Exception

                End Try
                Try
                    If frm_PreviewFrm.BWAvailable = True Then
                        Dim BillType = frm_PreviewFrm.dgv_PreviewData.Columns("BillType")
                        BillType.HeaderCell.Style.ForeColor = Color.Red
                        Dim RefName = frm_PreviewFrm.dgv_PreviewData.Columns("RefName")
                        RefName.HeaderCell.Style.ForeColor = Color.Red
                        Dim BWDebit = frm_PreviewFrm.dgv_PreviewData.Columns("BWDebit")
                        BWDebit.HeaderCell.Style.ForeColor = Color.Red
                        Dim BWCredit = frm_PreviewFrm.dgv_PreviewData.Columns("BWCredit")
                        BWCredit.HeaderCell.Style.ForeColor = Color.Red
                        Dim CreditPeriod = frm_PreviewFrm.dgv_PreviewData.Columns("CreditPeriod")
                        CreditPeriod.HeaderCell.Style.ForeColor = Color.Red
                    Else
                    End If
                Catch ex As Exception

                End Try

                Try
                    If frm_PreviewFrm.InventoriesAvailable = True Then
                        Dim ItemName = frm_PreviewFrm.dgv_PreviewData.Columns("ItemName")
                        ItemName.HeaderCell.Style.ForeColor = Color.Red
                        Dim Rate = frm_PreviewFrm.dgv_PreviewData.Columns("Rate")
                        Rate.HeaderCell.Style.ForeColor = Color.Red
                        Dim Quantity = frm_PreviewFrm.dgv_PreviewData.Columns("Quantity")
                        Quantity.HeaderCell.Style.ForeColor = Color.Red
                        Dim UOM = frm_PreviewFrm.dgv_PreviewData.Columns("UOM")
                        UOM.HeaderCell.Style.ForeColor = Color.Red
                        Dim LedgerItem = frm_PreviewFrm.dgv_PreviewData.Columns("LedgerItem")
                        LedgerItem.HeaderCell.Style.ForeColor = Color.Red
                    Else
                    End If
                Catch ex As Exception

                End Try

                ProgressBar1.Visible = False

                Try
                    ' The Excel settings and header renaming repeat the merged mode, so both modes
                    ' leave the active sheet's first row with the same spaced names.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()

                    Try
                        Globals.ThisAddIn.Application.Selection.Replace(What:="CostCategory", Replacement:="Cost Category",
                                                                LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Catch ex As Exception
                    End Try
                    Try
                        Globals.ThisAddIn.Application.Selection.Replace(What:="CostCentre", Replacement:="Cost Centre",
                                                                LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Catch ex As Exception
                    End Try
                    Try
                        Globals.ThisAddIn.Application.Selection.Replace(What:="CCDebit", Replacement:="CC Debit",
                                                                LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Catch ex As Exception
                    End Try
                    Try
                        Globals.ThisAddIn.Application.Selection.Replace(What:="CCCredit", Replacement:="CC Credit",
                                                                LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Catch ex As Exception
                    End Try

                    Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try

                ' As in the merged mode, ShowDialog blocks until the preview closes, and Excel
                ' updating and alerts come back only after that.
                frm_PreviewFrm.ShowDialog()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                If closeform = True Then
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Me.Close()
                End If
            Catch ex As Exception
            End Try
        End If
        ' Exit Sub in the checks above skips this block. The save and the sheet deletion run only
        ' after a branch finished, or after its Catch swallowed an error.
        Try
            ' Selecting the final sheet before the save makes it the active sheet at the moment
            ' the workbook is written.
            Try
                ' If finalsheetname does not exist, the selection fails silently and the save
                ' still runs on the active workbook.
                Globals.ThisAddIn.Application.Worksheets(GlobalVariable1.finalsheetname).Select()
            Catch ex As Exception

            End Try
            ' The save runs before the sheet deletion below, so the saved file still holds those
            ' two sheets until the workbook is saved again.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            ' The Boolean result is not acted on: both branches are empty, so the handler goes on
            ' to the sheet deletion whether or not duplicates were found. The check runs after the
            ' save, so the saved file does not depend on its result.
            If Duplicate_Voucher_Number_Validation(GlobalVariable1.finalsheetname) Then
            Else

            End If
        Catch ex As Exception

        End Try


        Try

            ' Excel asks for confirmation before deleting a worksheet unless alerts are off.
            ' DisplayAlerts is left False when this handler ends.
            Globals.ThisAddIn.Application.DisplayAlerts = False

            ' Both deletions share one Try: if copySheetName is missing, "Services_C" is not
            ' deleted either.
            Globals.ThisAddIn.Application.Sheets(copySheetName).Delete()
            ' Services_C is deleted by a fixed name, while the other working sheet is found
            ' through copySheetName.
            Globals.ThisAddIn.Application.Sheets("Services_C").Delete()

        Catch ex As Exception
        End Try
    End Sub

#End Region

    ''' <summary>False when a voucher number of the voucher sheet is used by more than one voucher.</summary>
    Private Function Duplicate_Voucher_Number_Validation(ByVal sheetName As String) As Boolean
        ' The sheet name is passed on unchanged and the helper's answer is returned as it is. In
        ' this handler the caller passes GlobalVariable1.finalsheetname, the sheet that was just
        ' selected and saved.
        Return AccountingVoucherSheets.NoDuplicateVoucherNumbers(sheetName)
    End Function

End Class
