' Builds a voucher preview from the converted sales data. After checking that a file was chosen,
' that the data was converted and that rows exist, it calls PreviewData, then copies each
' dtPreview row, column by column, into the grid of a new Frm_PreviewSales and numbers the
' vouchers by changes in SlNo. Optional groups (party details, cost centres, bill-wise details and
' inventory) are copied only where their source values are present, and each group sets a flag on
' the preview form that later turns its header cells red. When the consolidation box is checked,
' rows of one voucher that share a ledger are merged by summing their amounts. It then tidies the
' header text on the active Excel sheet, deletes the sheet named by DeletedShtName, shows the
' preview modally, and closes this form if closeform is True once the preview returns.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Management
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Win32.TaskScheduler
Imports Task = Microsoft.Win32.TaskScheduler.Task

Partial Public Class Frm_SalesData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Click handler for the preview button. The outer Try ends the whole handler silently on any
    ''' error that no inner block catches, so a failure partway through leaves no preview and shows
    ''' no message.
    ''' </summary>
    Private Sub btn_FormView_Click(sender As Object, e As EventArgs) Handles btn_FormView.Click
        ' Emptied at the start of every preview so that no entries from an earlier click remain in
        ' it.
        Ary_Row2DeleteInCC.Clear()
        ' Reset before the preview opens and read again only after obj.ShowDialog returns. If it
        ' is True at that point, this form closes as well.
        closeform = False
        Try
            ' Stops when the import option is chosen but no file path has been entered. Because
            ' "And" evaluates both sides, the text box is read in either case.
            If rb_ImportBankStatement.Checked = True And txt_BrowsePath.Text = "" Then
                MessageBox.Show("Please import the Sales format.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' The preview runs only when a tab other than the one named "Input" is selected. On
            ' "TabPage2", an empty dgv_SalesData also stops the preview before any work is done.
            If TabControl1.SelectedTab.Name = "Input" Then
                MessageBox.Show("Please click on convert data.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else

                If TabControl1.SelectedTab.Name = "TabPage2" Then
                    If dgv_SalesData.Rows.Count = 0 Then
                        MessageBox.Show("No data available to preview.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                End If

                Try
                    ' Only sets IsOptionalValue to True. This handler never sets it back to False,
                    ' so an earlier True stays in place.
                    If Chk_ISOptional.Checked = True Then
                        IsOptionalValue = True
                    End If
                Catch ex As Exception
                End Try


                ' dtPreview is read only after this call. An empty table at this point ends the
                ' click with a message, and no preview form is shown.
                PreviewData()

                If (dtPreview.Rows.Count = 0) Then
                    MessageBox.Show("No data available. Please select correct options to preview vouchers", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                EndPrb()
                ProgressBar1.Visible = True
                ' The preview form gets the statistics grid, the Tally flag and the whole
                ' dtPreview table before any grid rows are added. It starts in manual mode, and
                ' LedgerColforExcel runs while its grid is still empty.
                Dim obj = New Frm_PreviewSales
                obj.DataGridView1 = dgv_Statistics
                If chk_LoadTallyData.Checked Then
                    obj.Loadtallydata = True
                Else
                    obj.Loadtallydata = False
                End If


                obj.dtpreviewdata = dtPreview
                obj.rb_Manual.Checked = True
                obj.LedgerColforExcel()
                Try
                    ' Kept in its own Try so that a failure while setting the file name does not
                    ' stop the preview.
                    obj.txt_FileName.Text = txt_CompanyName.Text
                Catch ex As Exception

                End Try
                Dim col As Integer = 0

                col = 1
                ' The maximum equals the row count and the loop sets Value from 0 to Count - 1, so
                ' Value never goes past Maximum.
                ProgressBar1.Maximum = dtPreview.Rows.Count
                Dim kk As Integer = 0


                ' The registration types accepted as they are. Any other non-empty value in "GST
                ' Registration Type" is shown as "Unknown".
                Dim ary_gst As New List(Of String)
                Try
                    ary_gst.Add("Unknown")
                    ary_gst.Add("Composition")
                    ary_gst.Add("Consumer")
                    ary_gst.Add("Regular")
                    ary_gst.Add("Unregistered")
                Catch ex As Exception
                End Try

                ' Voucher counter written into each grid row's SlNo. It rises by one whenever a
                ' row's SlNo text differs from the row above. For example, source SlNo values 7,
                ' 7, 9 give 1, 1, 2.
                Dim voutcount As Integer = 0

                ' Each pass adds one grid row and writes only into Rows(i), so grid row i always
                ' matches dtPreview row i. Each field sits in its own Try because DataRow.Item
                ' throws when the named column is absent, and a missing column should only leave
                ' that one cell empty.
                For i As Integer = 0 To dtPreview.Rows.Count - 1

                    obj.dgv_PreviewData.Rows.Add()
                    kk = kk + 1

                    Try
                        If dtPreview.Rows(i).Item("SlNo").ToString() <> "" Then

                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        ' The date is read through CurrentDate_For_Date_format and printed with
                        ' SystemDateFormat. If printing throws, the fallback builds an unpadded
                        ' day-month-year string: day 5 and month 3 give "5-3-" followed by the
                        ' year. If the parse itself fails, the fallback throws again and the cell
                        ' stays empty.
                        If dtPreview.Rows(i).Item("Date").ToString() <> "" Then
                            Try
                                Dim D1 As DateTime = CurrentDate_For_Date_format(dtPreview.Rows(i).Item("Date").ToString())
                                Dim dateStr As DateTime = New DateTime(D1.Year, D1.Month, D1.Day).Date
                                obj.dgv_PreviewData.Rows(i).Cells("TrDate").Value = dateStr.ToString(SystemDateFormat)
                            Catch ex As Exception
                                Dim D1 As DateTime = CurrentDate_For_Date_format(dtPreview.Rows(i).Item("Date").ToString())
                                Dim dateStr As String = D1.Day & "-" & D1.Month & "-" & D1.Year
                                obj.dgv_PreviewData.Rows(i).Cells("TrDate").Value = dateStr
                            End Try


                        End If
                    Catch ex As Exception
                    End Try




                    Try
                        If dtPreview.Rows(i).Item("LedgerName").ToString <> "" Then
                            ' Branches on the preview form's Tally radio button, not on the
                            ' Loadtallydata flag set above. With Tally chosen, each ledger must
                            ' appear in obj.ListofLedgers. A missing one shows a message for that
                            ' row and switches the preview to manual, but the ledger name is
                            ' written to the cell either way.
                            If obj.rb_LoadTallyData.Checked = True Then
                                If obj.ListofLedgers.Contains(dtPreview.Rows(i).Item("LedgerName").ToString) Then
                                    obj.dgv_PreviewData.Rows(i).Cells("Led_Name").Value = dtPreview.Rows(i).Item("LedgerName").ToString

                                Else
                                    MessageBox.Show("Ledgers not available in Tally. Please make sure the ledgers are created.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    obj.rb_Manual.Checked = True
                                    obj.dgv_PreviewData.Rows(i).Cells("Led_Name").Value = dtPreview.Rows(i).Item("LedgerName").ToString
                                End If
                            Else
                                obj.dgv_PreviewData.Rows(i).Cells("Led_Name").Value = dtPreview.Rows(i).Item("LedgerName").ToString
                            End If
                        End If
                    Catch ex As Exception
                    End Try

                    ' Party details are copied only when the user asks for them. Each field has
                    ' its own Try, so a missing source column skips only that field.
                    If Chk_AddPartyDetails.Checked Then
                        Try
                            obj.dgv_PreviewData.Rows(i).Cells("MailingName").Value = dtPreview.Rows(i).Item("MailingName").ToString
                        Catch ex As Exception

                        End Try
                        Try
                            obj.dgv_PreviewData.Rows(i).Cells("PartyAddress1").Value = dtPreview.Rows(i).Item("Address1").ToString

                        Catch ex As Exception

                        End Try

                        Try
                            obj.dgv_PreviewData.Rows(i).Cells("PartyAddress2").Value = dtPreview.Rows(i).Item("Address2").ToString

                        Catch ex As Exception

                        End Try
                        Try
                            obj.dgv_PreviewData.Rows(i).Cells("PartyAddress3").Value = dtPreview.Rows(i).Item("Address3").ToString

                        Catch ex As Exception

                        End Try
                        Try
                            obj.dgv_PreviewData.Rows(i).Cells("LedStateName").Value = dtPreview.Rows(i).Item("StateName").ToString
                        Catch ex As Exception

                        End Try
                        Try
                            obj.dgv_PreviewData.Rows(i).Cells("CountryName").Value = dtPreview.Rows(i).Item("CountryName").ToString
                        Catch ex As Exception

                        End Try
                        Try
                            obj.dgv_PreviewData.Rows(i).Cells("PartyGSTIN").Value = dtPreview.Rows(i).Item("PartyGSTIN").ToString
                        Catch ex As Exception

                        End Try
                        Try
                            obj.dgv_PreviewData.Rows(i).Cells("Place_Of_Supply").Value = dtPreview.Rows(i).Item("PlaceOfSupply").ToString
                        Catch ex As Exception

                        End Try
                    End If


                    Try
                        ' An empty voucher type or number leaves the cell blank rather than
                        ' writing an empty string.
                        If dtPreview.Rows(i).Item("VchType").ToString <> "" Then
                            obj.dgv_PreviewData.Rows(i).Cells("VchType").Value = dtPreview.Rows(i).Item("VchType").ToString

                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        If dtPreview.Rows(i).Item("VchNumber").ToString <> "" Then
                            obj.dgv_PreviewData.Rows(i).Cells("VchNumber").Value = dtPreview.Rows(i).Item("VchNumber").ToString

                        End If
                    Catch ex As Exception

                    End Try
                    ' A voucher starts at the first line of each converted row (one invoice), on
                    ' whichever side its party stands: debit for sales, credit for purchases.
                    If i = 0 OrElse dtPreview.Rows(i).Item("SlNo").ToString() <> dtPreview.Rows(i - 1).Item("SlNo").ToString() Then voutcount += 1
                    Try
                        Dim drdccheck = Convert.ToDouble(dtPreview.Rows(i).Item("Debit").ToString())
                        obj.dgv_PreviewData.Rows(i).Cells("SlNo").Value = voutcount
                        If drdccheck = 0 Or drdccheck = 0.00 Then


                        Else
                            obj.dgv_PreviewData.Rows(i).Cells("Debit").Value = Convert.ToDouble(dtPreview.Rows(i).Item("Debit").ToString())

                        End If
                    Catch ex As Exception
                    End Try
                    Try


                        ' Mirrors the debit block. For example, a row with an empty Debit and a
                        ' Credit of 250 takes its SlNo from this block and shows 250 only under
                        ' Credit.
                        Dim Crcheck1 = Convert.ToDouble(dtPreview.Rows(i).Item("Credit").ToString())
                        obj.dgv_PreviewData.Rows(i).Cells("SlNo").Value = voutcount
                        If Crcheck1 = 0 Or Crcheck1 = 0 Then

                        Else
                            obj.dgv_PreviewData.Rows(i).Cells("Credit").Value = Convert.ToDouble(dtPreview.Rows(i).Item("Credit").ToString())

                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        If dtPreview.Rows(i).Item("Narration").ToString <> "" Then
                            obj.dgv_PreviewData.Rows(i).Cells("Narration").Value = dtPreview.Rows(i).Item("Narration").ToString

                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        If dtPreview.Rows(i).Item("LedgerWiseNarration").ToString <> "" Then
                            obj.dgv_PreviewData.Rows(i).Cells("LedgerWiseNarration").Value = dtPreview.Rows(i).Item("LedgerWiseNarration").ToString
                        Else

                        End If

                    Catch ex As Exception

                    End Try

                    Try
                        ' "Sales Ref No" fills two grid columns, ReferenceNo here and SalesRefNo
                        ' further down.
                        If dtPreview.Rows(i).Item("Sales Ref No").ToString <> "" Then
                            obj.dgv_PreviewData.Rows(i).Cells("ReferenceNo").Value = dtPreview.Rows(i).Item("Sales Ref No").ToString
                        Else

                        End If

                    Catch ex As Exception

                    End Try

                    Try
                        If dtPreview.Rows(i).Item("Place Of Supply").ToString <> "" Then
                            obj.dgv_PreviewData.Rows(i).Cells("PlaceOfSupply").Value = dtPreview.Rows(i).Item("Place Of Supply").ToString
                        Else

                        End If

                    Catch ex As Exception

                    End Try

                    Try
                        If dtPreview.Rows(i).Item("Party Name").ToString <> "" Then
                            obj.dgv_PreviewData.Rows(i).Cells("PartyLedgerName").Value = dtPreview.Rows(i).Item("Party Name").ToString
                        Else

                        End If

                    Catch ex As Exception

                    End Try

                    Try
                        If dtPreview.Rows(i).Item("Buyer Name").ToString <> "" Then
                            obj.dgv_PreviewData.Rows(i).Cells("BuyerName").Value = dtPreview.Rows(i).Item("Buyer Name").ToString
                        Else

                        End If

                    Catch ex As Exception

                    End Try

                    Try
                        ' Same parse, print and fallback sequence as the transaction date, applied
                        ' to the value date.
                        If dtPreview.Rows(i).Item("Value Date").ToString <> "" Then
                            Try
                                Dim D1 As DateTime = CurrentDate_For_Date_format(dtPreview.Rows(i).Item("Value Date").ToString())
                                Dim dateStr As DateTime = New DateTime(D1.Year, D1.Month, D1.Day).Date
                                obj.dgv_PreviewData.Rows(i).Cells("ValueDate").Value = dateStr.ToString(SystemDateFormat)
                            Catch ex As Exception
                                Dim D1 As DateTime = CurrentDate_For_Date_format(dtPreview.Rows(i).Item("Value Date").ToString())
                                Dim dateStr As String = D1.Day & "-" & D1.Month & "-" & D1.Year
                                obj.dgv_PreviewData.Rows(i).Cells("ValueDate").Value = dateStr
                            End Try


                        End If
                    Catch ex As Exception
                    End Try



                    Try
                        If dtPreview.Rows(i).Item("Sales Ref No").ToString <> "" Then
                            obj.dgv_PreviewData.Rows(i).Cells("SalesRefNo").Value = dtPreview.Rows(i).Item("Sales Ref No").ToString
                        Else

                        End If

                    Catch ex As Exception

                    End Try

                    Try
                        If dtPreview.Rows(i).Item("Entered By").ToString <> "" Then
                            obj.dgv_PreviewData.Rows(i).Cells("EnteredBy").Value = dtPreview.Rows(i).Item("Entered By").ToString
                        Else

                        End If

                    Catch ex As Exception
                    End Try


                    Try
                        If dtPreview.Rows(i).Item("Inst No").ToString <> "" Then
                            obj.dgv_PreviewData.Rows(i).Cells("ChequeNo").Value = dtPreview.Rows(i).Item("Inst No").ToString
                        Else
                        End If

                    Catch ex As Exception
                    End Try
                    Try
                        ' Bill due dates use the same parse, print and fallback sequence as the
                        ' other two dates.
                        If dtPreview.Rows(i).Item("Bill Due Date").ToString <> "" Then

                            Try
                                Dim D1 As DateTime = CurrentDate_For_Date_format(dtPreview.Rows(i).Item("Bill Due Date").ToString())
                                Dim dateStr As DateTime = New DateTime(D1.Year, D1.Month, D1.Day).Date
                                obj.dgv_PreviewData.Rows(i).Cells("BillDueDate").Value = dateStr.ToString(SystemDateFormat)
                            Catch ex As Exception
                                Dim D1 As DateTime = CurrentDate_For_Date_format(dtPreview.Rows(i).Item("Bill Due Date").ToString())
                                Dim dateStr As String = D1.Day & "-" & D1.Month & "-" & D1.Year
                                obj.dgv_PreviewData.Rows(i).Cells("BillDueDate").Value = dateStr
                            End Try


                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        If dtPreview.Rows(i).Item("GSTIN").ToString <> "" Then
                            obj.dgv_PreviewData.Rows(i).Cells("GSTIN").Value = dtPreview.Rows(i).Item("GSTIN").ToString
                        Else
                        End If

                    Catch ex As Exception
                    End Try

                    Try
                        If dtPreview.Rows(i).Item("GST Registration Type").ToString <> "" Then
                            ' List.Contains is case-sensitive, so "Regular" is kept, while
                            ' "regular" or any value not in the list becomes "Unknown". An empty
                            ' source value leaves the cell blank.
                            If ary_gst.Contains(dtPreview.Rows(i).Item("GST Registration Type").ToString) Then
                                obj.dgv_PreviewData.Rows(i).Cells("GSTRegisterationType").Value = dtPreview.Rows(i).Item("GST Registration Type").ToString
                            Else
                                obj.dgv_PreviewData.Rows(i).Cells("GSTRegisterationType").Value = ("Unknown")
                            End If


                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        If dtPreview.Rows(i).Item("PAN").ToString <> "" Then
                            obj.dgv_PreviewData.Rows(i).Cells("PAN").Value = dtPreview.Rows(i).Item("PAN").ToString

                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        If dtPreview.Rows(i).Item("VAT TIN No").ToString <> "" Then
                            obj.dgv_PreviewData.Rows(i).Cells("VATTINNo").Value = dtPreview.Rows(i).Item("VAT TIN No").ToString

                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        If dtPreview.Rows(i).Item("CST No").ToString <> "" Then
                            obj.dgv_PreviewData.Rows(i).Cells("CSTNo").Value = dtPreview.Rows(i).Item("CST No").ToString
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        ' Only the first address line feeds the Address column. The other address
                        ' lines appear only under party details.
                        If dtPreview.Rows(i).Item("Address1").ToString <> "" Then
                            obj.dgv_PreviewData.Rows(i).Cells("Address").Value = dtPreview.Rows(i).Item("Address1").ToString

                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        If dtPreview.Rows(i).Item("Country").ToString <> "" Then
                            obj.dgv_PreviewData.Rows(i).Cells("Country").Value = dtPreview.Rows(i).Item("Country").ToString

                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        If dtPreview.Rows(i).Item("State Name").ToString <> "" Then
                            obj.dgv_PreviewData.Rows(i).Cells("StateName").Value = dtPreview.Rows(i).Item("State Name").ToString

                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        If dtPreview.Rows(i).Item("Place Of Supply").ToString <> "" Then
                            obj.dgv_PreviewData.Rows(i).Cells("PlaceOfSupply").Value = dtPreview.Rows(i).Item("Place Of Supply").ToString

                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        ' Cost-centre fields are copied only on rows whose ledger equals the
                        ' ledger selected in cb_CrAmt. If nothing is selected, SelectedItem is
                        ' Nothing, and the exception skips all four fields for that row. Any
                        ' non-empty field sets CCAvailable, which later colours the cost-centre
                        ' headers.
                        If cb_CrAmt.SelectedItem.ToString() = dtPreview.Rows(i).Item("LedgerName").ToString() Then
                            Try

                                If dtPreview.Rows(i).Item("Cost Category").ToString <> "" Then
                                    obj.CCAvailable = True
                                    obj.dgv_PreviewData.Rows(i).Cells("CostCategory").Value = dtPreview.Rows(i).Item("Cost Category").ToString
                                Else
                                End If
                            Catch ex As Exception

                            End Try
                            Try
                                If dtPreview.Rows(i).Item("Cost Centre").ToString <> "" Then
                                    obj.CCAvailable = True
                                    obj.dgv_PreviewData.Rows(i).Cells("CostCentre").Value = dtPreview.Rows(i).Item("Cost Centre").ToString
                                Else
                                End If
                            Catch ex As Exception

                            End Try
                            Try
                                If dtPreview.Rows(i).Item("CC Debit").ToString <> "" Then
                                    obj.CCAvailable = True
                                    obj.dgv_PreviewData.Rows(i).Cells("CCDebit").Value = dtPreview.Rows(i).Item("CC Debit").ToString
                                Else
                                End If
                            Catch ex As Exception

                            End Try
                            Try
                                If dtPreview.Rows(i).Item("CC Credit").ToString <> "" Then
                                    obj.CCAvailable = True
                                    obj.dgv_PreviewData.Rows(i).Cells("CCCredit").Value = dtPreview.Rows(i).Item("CC Credit").ToString
                                Else
                                End If
                            Catch ex As Exception

                            End Try

                        End If

                    Catch ex As Exception

                    End Try

                    Try
                        ' Bill-wise fields are copied only when the row's Debit text is non-empty,
                        ' so credit-only rows carry no bill details. Any value found sets
                        ' BWAvailable for the header colouring below.
                        If Not dtPreview.Rows(i).Item("Debit").ToString = "" Then

                            Try

                                    If dtPreview.Rows(i).Item("Bill Type").ToString <> "" Then
                                        obj.BWAvailable = True
                                        obj.dgv_PreviewData.Rows(i).Cells("BillType").Value = dtPreview.Rows(i).Item("Bill Type").ToString
                                    Else
                                    End If
                            Catch ex As Exception
                            End Try
                            Try
                                If dtPreview.Rows(i).Item("Ref Name").ToString <> "" Then
                                    obj.BWAvailable = True
                                    obj.dgv_PreviewData.Rows(i).Cells("RefName").Value = dtPreview.Rows(i).Item("Ref Name").ToString
                                Else
                                End If
                            Catch ex As Exception
                            End Try
                            Try
                                If dtPreview.Rows(i).Item("Credit Period").ToString <> "" Then
                                    obj.BWAvailable = True
                                    obj.dgv_PreviewData.Rows(i).Cells("CreditPeriod").Value = dtPreview.Rows(i).Item("Credit Period").ToString
                                Else
                                End If
                            Catch ex As Exception
                            End Try
                            Try
                                If dtPreview.Rows(i).Item("BW Debit").ToString <> "" Then
                                    obj.BWAvailable = True
                                    obj.dgv_PreviewData.Rows(i).Cells("BWDebit").Value = dtPreview.Rows(i).Item("BW Debit").ToString
                                Else
                                End If
                            Catch ex As Exception
                            End Try

                            Try
                                If dtPreview.Rows(i).Item("BW Credit").ToString <> "" Then
                                    obj.BWAvailable = True
                                    obj.dgv_PreviewData.Rows(i).Cells("BWCredit").Value = dtPreview.Rows(i).Item("BW Credit").ToString
                                Else
                                End If
                            Catch ex As Exception
                            End Try

                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        ' Any non-empty inventory field sets InventoriesAvailable, which later
                        ' colours the item, rate, quantity, unit and ledger-item headers.
                        If dtPreview.Rows(i).Item("Item Name").ToString <> "" Then
                            obj.InventoriesAvailable = True
                            obj.dgv_PreviewData.Rows(i).Cells("ItemName").Value = dtPreview.Rows(i).Item("Item Name").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(i).Item("Rate").ToString <> "" Then
                            obj.InventoriesAvailable = True
                            obj.dgv_PreviewData.Rows(i).Cells("Rate").Value = dtPreview.Rows(i).Item("Rate").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(i).Item("Ledger Item").ToString <> "" Then
                            obj.InventoriesAvailable = True
                            obj.dgv_PreviewData.Rows(i).Cells("LedgerItem").Value = dtPreview.Rows(i).Item("Ledger Item").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(i).Item("UOM").ToString <> "" Then
                            obj.InventoriesAvailable = True
                            obj.dgv_PreviewData.Rows(i).Cells("UOM").Value = dtPreview.Rows(i).Item("UOM").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(i).Item("Quantity").ToString <> "" Then
                            obj.InventoriesAvailable = True
                            obj.dgv_PreviewData.Rows(i).Cells("Quantity").Value = dtPreview.Rows(i).Item("Quantity").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(i).Item("Godown").ToString <> "" Then
                            obj.InventoriesAvailable = True
                            obj.dgv_PreviewData.Rows(i).Cells("Godown").Value = dtPreview.Rows(i).Item("Godown").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(i).Item("Narration").ToString <> "" Then
                            obj.dgv_PreviewData.Rows(i).Cells("Narration").Value = dtPreview.Rows(i).Item("Narration").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(i).Item("LedgerWiseNarration").ToString <> "" Then
                            obj.dgv_PreviewData.Rows(i).Cells("LedgerWiseNarration").Value = dtPreview.Rows(i).Item("LedgerWiseNarration").ToString
                        End If
                    Catch ex As Exception
                    End Try


                    ' Moves the bar to the current index and refreshes it through UpdatePBar on
                    ' every row.
                    ProgressBar1.Value = i
                    UpdatePBar()

                Next

                ' Merges repeated ledgers within a voucher. Consecutive grid rows that share
                ' TrDate, VchType and VchNumber form one voucher. Within it, a later row whose
                ' ledger already appeared has its amount added to the first row with that ledger,
                ' and it is marked for removal. SlNo values are then renumbered 1, 2, 3 by
                ' voucher.
                If Chk_Sales_TotalMultipleTransInSigleRow.Checked Then
                    Try

                        Dim v1 As Integer = 1
                        Dim i2 As Integer = 0
                        ' Grid indexes of the merged rows. They are removed only after the scan,
                        ' so every index used during the scan still points at the original row.
                        Dim LeaveRows As New ArrayList

                        Dim qtydecial2 As String = ""

                        Dim Cons_SlALl_Values As String = ""
                        Dim Cons_SlNo As String = ""
                        Dim Cons_TrDate As String = ""
                        Dim Cons_LedgerName As String = ""
                        Dim Prev_VchType As String = ""
                        Dim Cons_VchType As String = ""
                        Dim Prev_VchNumber As String = ""
                        Dim Cons_VchNumber As String = ""
                        Dim Cons_Debit_Amount As String = ""
                        Dim Cons_Credit_Amount As String = ""

                        ' These three lists run in parallel, one entry per row of the current
                        ' voucher, duplicates included. Entry yu therefore belongs to grid row i2
                        ' + yu.
                        Dim ary_ledgers_ForSum As New ArrayList
                        Dim ary_DebitAmount_ForSum As New ArrayList
                        Dim ary_CreditAmount_ForSum As New ArrayList

                        For p As Integer = 0 To obj.dgv_PreviewData.RowCount - 1

                            ' Cell values are read into strings. An empty cell gives Nothing,
                            ' which VB string comparison treats as equal to "".
                            Cons_SlNo = obj.dgv_PreviewData.Rows(p).Cells("SlNo").Value
                            Cons_TrDate = obj.dgv_PreviewData.Rows(p).Cells("TrDate").Value
                            Cons_LedgerName = obj.dgv_PreviewData.Rows(p).Cells("Led_Name").Value
                            Cons_VchType = obj.dgv_PreviewData.Rows(p).Cells("VchType").Value
                            Cons_VchNumber = obj.dgv_PreviewData.Rows(p).Cells("VchNumber").Value
                            Dim matchedIndex As Integer

                            Try

                                Cons_Debit_Amount = obj.dgv_PreviewData.Rows(p).Cells("Debit").Value

                            Catch ex As Exception

                            End Try


                            Try
                                Cons_Credit_Amount = obj.dgv_PreviewData.Rows(p).Cells("Credit").Value
                            Catch ex As Exception

                            End Try


                            ' A row continues the current voucher only when its date, type and
                            ' number all equal the previous row's. Any change starts a new
                            ' voucher, even if the same values return later on.
                            If Cons_TrDate = Cons_SlALl_Values And Cons_VchType = Prev_VchType And Cons_VchNumber = Prev_VchNumber Then

                                ' Worked example: rows A debit 100, B credit 100, A debit 50 in
                                ' one voucher. At the third row, A matches yu = 0, so row i2 + 0
                                ' gets 100 + 50 = 150 and the third row is queued for removal.
                                If ary_ledgers_ForSum.Contains(Cons_LedgerName) Then
                                    For yu As Integer = 0 To ary_ledgers_ForSum.Count - 1
                                        If Cons_LedgerName = ary_ledgers_ForSum(yu).ToString Then

                                            ' A non-empty Debit means debits are summed. Otherwise
                                            ' the row's Credit is summed against the stored credit
                                            ' of the matching ledger.
                                            If Not Cons_Debit_Amount = "" Then
                                                Dim res_1 = Convert.ToDouble(Cons_Debit_Amount)
                                                Dim res_2 = Convert.ToDouble(ary_DebitAmount_ForSum(yu))

                                                Dim res_TOtalSum As Double = res_1 + res_2
                                                ' Writes the running total into the first row of the
                                                ' ledger and stores it in the list as well, so a
                                                ' third occurrence adds onto the sum rather than
                                                ' onto the original amount.
                                                obj.dgv_PreviewData.Rows(i2 + yu).Cells("Debit").Value = res_TOtalSum
                                                ary_DebitAmount_ForSum(yu) = res_TOtalSum
                                                If LeaveRows.Contains(p) Then

                                                Else
                                                    LeaveRows.Add(p)
                                                End If

                                            ElseIf Cons_Debit_Amount = "" Then
                                                Dim res_1 = Convert.ToDouble(Cons_Credit_Amount)
                                                Dim res_2 = Convert.ToDouble(ary_CreditAmount_ForSum(yu))
                                                Dim res_TOtalSum As Double = res_1 + res_2
                                                obj.dgv_PreviewData.Rows(i2 + yu).Cells("Credit").Value = res_TOtalSum
                                                ary_CreditAmount_ForSum(yu) = res_TOtalSum
                                                If LeaveRows.Contains(p) Then

                                                Else
                                                    LeaveRows.Add(p)
                                                End If

                                            End If
                                            matchedIndex = yu

                                        End If

                                    Next

                                End If
                                obj.dgv_PreviewData.Rows(p).Cells("SlNo").Value = v1


                            Else
                                ' When a new voucher starts, i2 moves past all rows of the
                                ' previous one. Because every row was added to the list, the count
                                ' equals that voucher's row count, so i2 becomes the grid index of
                                ' the new voucher's first row.
                                i2 = i2 + ary_ledgers_ForSum.Count

                                ary_ledgers_ForSum.Clear()
                                ary_DebitAmount_ForSum.Clear()
                                ary_CreditAmount_ForSum.Clear()

                                ' The first row keeps number 1. Each later voucher start
                                ' increments v1, and rows that continue a voucher reuse the
                                ' current v1.
                                If p = 0 Then
                                    obj.dgv_PreviewData.Rows(p).Cells("SlNo").Value = v1
                                Else
                                    v1 = v1 + 1
                                    obj.dgv_PreviewData.Rows(p).Cells("SlNo").Value = v1

                                End If
                            End If
                            ' Remembers this row's date, type and number for the comparison on the
                            ' next row, and records its ledger and amounts at the next index of
                            ' the current voucher.
                            Cons_SlALl_Values = Cons_TrDate
                            ary_ledgers_ForSum.Add(Cons_LedgerName)
                            Prev_VchType = Cons_VchType
                            Prev_VchNumber = Cons_VchNumber
                            ary_DebitAmount_ForSum.Add(Cons_Debit_Amount)
                            ary_CreditAmount_ForSum.Add(Cons_Credit_Amount)

                        Next

                        Try
                            ' Sorted ascending and removed from the highest index down, so each
                            ' removal leaves the indexes still waiting in the list unchanged.
                            LeaveRows.Sort()

                            For i3 As Integer = LeaveRows.Count - 1 To 0 Step -1
                                obj.dgv_PreviewData.Rows.RemoveAt(LeaveRows(i3))
                            Next

                        Catch ex As Exception

                        End Try



                    Catch ex As Exception

                    End Try


                End If

                Try
                    ' Marks the columns that every preview needs by colouring their header text
                    ' red. Columns(name) returns Nothing for a name the grid lacks, and the
                    ' resulting exception ends the block at that point, after the earlier columns
                    ' are already coloured.
                    With obj.dgv_PreviewData.Columns("SlNo")
                        .HeaderCell.Style.ForeColor = Color.Red
                    End With

                    With obj.dgv_PreviewData.Columns("TrDate")
                        .HeaderCell.Style.ForeColor = Color.Red
                    End With

                    With obj.dgv_PreviewData.Columns("VchType")
                        .HeaderCell.Style.ForeColor = Color.Red
                    End With
                    With obj.dgv_PreviewData.Columns("VchNumber")
                        .HeaderCell.Style.ForeColor = Color.Red
                    End With
                    With obj.dgv_PreviewData.Columns("Debit")
                        .HeaderCell.Style.ForeColor = Color.Red
                    End With
                    With obj.dgv_PreviewData.Columns("Credit")
                        .HeaderCell.Style.ForeColor = Color.Red
                    End With
                    With obj.dgv_PreviewData.Columns("TransType")
                        .HeaderCell.Style.ForeColor = Color.Red
                    End With
                    With obj.dgv_PreviewData.Columns("LedgerName")
                        .HeaderCell.Style.ForeColor = Color.Red
                    End With

                Catch ex As Exception

                End Try


                Try
                    ' Cost-centre headers turn red only when at least one row supplied a
                    ' cost-centre value during the copy loop.
                    If obj.CCAvailable = True Then
                        With obj.dgv_PreviewData.Columns("CostCategory")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With
                        With obj.dgv_PreviewData.Columns("CostCentre")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With
                        With obj.dgv_PreviewData.Columns("CCDebit")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With
                        With obj.dgv_PreviewData.Columns("CCCredit")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With
                    End If


                Catch ex As Exception

                End Try
                Try
                    ' Bill-wise headers are coloured only if some row set BWAvailable in the copy
                    ' loop.
                    If obj.BWAvailable = True Then
                        With obj.dgv_PreviewData.Columns("BillType")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With
                        With obj.dgv_PreviewData.Columns("RefName")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With
                        With obj.dgv_PreviewData.Columns("BWDebit")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With
                        With obj.dgv_PreviewData.Columns("BWCredit")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With
                        With obj.dgv_PreviewData.Columns("CreditPeriod")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With
                    End If

                Catch ex As Exception

                End Try
                Try
                    ' Inventory headers are coloured only if some row set InventoriesAvailable.
                    ' Godown is not among them.
                    If obj.InventoriesAvailable = True Then
                        With obj.dgv_PreviewData.Columns("ItemName")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With
                        With obj.dgv_PreviewData.Columns("Rate")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With
                        With obj.dgv_PreviewData.Columns("Quantity")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With
                        With obj.dgv_PreviewData.Columns("UOM")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With
                        With obj.dgv_PreviewData.Columns("LedgerItem")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With
                    End If
                Catch ex As Exception

                End Try
                ProgressBar1.Visible = False

                Try
                    ' Alerts and screen updating stay off until the preview dialog closes. Row 1
                    ' of whichever sheet is active is selected, so the replacements below touch
                    ' only that header row.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                    Try
                        ' xlWhole replaces only cells whose entire text matches, without regard to
                        ' case. A cell reading "CostCategory" becomes "Cost Category", while
                        ' "CostCategoryCode" is left unchanged. Each replacement has its own Try,
                        ' so one failure does not block the others.
                        Globals.ThisAddIn.Application.Selection.Replace(What:="CostCategory", Replacement:="Cost Category",
                                          LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows,
                                          MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.Selection.Replace(What:="CostCentre", Replacement:="Cost Centre",
                                          LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows,
                                          MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.Selection.Replace(What:="CCDebit", Replacement:="CC Debit",
                                          LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows,
                                          MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    Catch ex As Exception

                    End Try
                    Try

                        Globals.ThisAddIn.Application.Selection.Replace(What:="CCCredit", Replacement:="CC Credit",
                                          LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows,
                                          MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Catch ex As Exception

                    End Try

                    ' Column widths are refitted after the header text has grown, and the
                    ' selection returns to A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Catch ex As Exception

                End Try
                Try
                    ' With DisplayAlerts off, Excel deletes the sheet without asking for
                    ' confirmation. If no sheet has that name, the exception is swallowed.
                    Globals.ThisAddIn.Application.Sheets(DeletedShtName).Delete
                Catch ex As Exception

                End Try
                ' Blocks until the preview form closes. Only then are Excel's screen updating and
                ' alerts turned back on.
                obj.ShowDialog()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True

                ' closeform was set to False at the start of this click, so this form closes only
                ' when something set it to True while the preview was open.
                If closeform = True Then
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Me.Close()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub


End Class
