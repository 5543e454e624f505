' Loads a saved sales or purchase configuration for the company picked in cb_selectConfigSettings
' and writes its values back into the form's controls. The handler reads the matching row of
' SalesAndPurchaseConfiguration from a local Access database over OLE DB into local strings. It
' then picks a layout: single entry, multiple rows or multiple columns. Only that layout's group
' box is shown and docked to fill. Ledger and amount lists saved as "*"-joined text are split and
' written into existing grid rows, through FillMultiColManualAmounts for manual column amounts and
' through inline loops for the rest. Most control assignments sit in their own Try, so one failing
' setter does not stop the others, while database failures reach the outer Catch and its message
' box.
Imports System.Data.OleDb
Imports Mixpanel
Imports WINCER_Tab.CustomTabControl
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Frm_SalesData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every change of the configuration selection, and the selected item's text is the
    ''' CompanyName key. The combos must already hold their items and the grids their rows before
    ''' this runs, because the method only selects existing items and writes into existing cells; it
    ''' never adds grid rows.
    ''' </summary>
    Private Sub cb_selectConfigSettings_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_selectConfigSettings.SelectedIndexChanged
        ' The wait message is shown before the outer Try, so it is issued even when everything
        ' after it fails.
        WINCER_PF.processThread.Show("Loading settings...Please wait")
        ' Every value starts as Nothing and is filled only from a matching row. With no match, VB
        ' string comparisons treat Nothing as an empty string, so none of the "Single", "Multiple"
        ' or option branches below is taken and the controls are set from Nothing.
        Dim CompanyName As String = Nothing
        Dim SelectVchDate As String = Nothing
        Dim SelectVchType As String = Nothing
        Dim SelectVchNumber As String = Nothing
        Dim SelectLedgerName As String = Nothing
        Dim SingleMultiTrans As String = Nothing
        Dim SingleGSTLedger As String = Nothing
        Dim SingleGSTamt As String = Nothing
        Dim SingleIGSTLedger As String = Nothing
        Dim SingleIGSTAmt As String = Nothing
        Dim SingleCGSTLedger As String = Nothing
        Dim SingleCGSTamt As String = Nothing
        Dim SingleSGSTLedger As String = Nothing
        Dim SingleSGSTAmt As String = Nothing
        Dim SingleCessLedger As String = Nothing
        Dim SingleCessamt As String = Nothing
        Dim MultipleTransType As String = Nothing
        Dim MultiRowEntryType As String = Nothing
        Dim MultiRowManualGSTAmount As String = Nothing
        Dim MultiRowManualIGSTAmount As String = Nothing
        Dim MultiRowManualCGSTAmount As String = Nothing
        Dim MultiRowManualSGSTAmount As String = Nothing
        Dim MultiRowManualCessAmount As String = Nothing
        Dim MultiRowAutoGSTAmount As String = Nothing
        Dim MultiRowAutoIGSTAmount As String = Nothing
        Dim MultiRowAutoCGSTAmount As String = Nothing
        Dim MultiRowAutoCSGTAmount As String = Nothing
        Dim MultiRowAutoCessAmount As String = Nothing
        Dim MultiRowCGSTSGSTRateCol As String = Nothing
        Dim MultiRowGSTLedgerNames As String = Nothing
        Dim MultiRowCGSTLedgerNames As String = Nothing
        Dim MultiRowSGSTLedgername As String = Nothing
        Dim MultiRowCessLedgername As String = Nothing
        Dim MultiRowIGSTRatecol As String = Nothing
        Dim MultiRowIGSTGSTLedgerNames As String = Nothing
        Dim MultiRowIGSTLedgerNames As String = Nothing
        Dim MultiRowIGSTCessLedgerName As String = Nothing
        Dim MultiColManualGSTAmount As String = Nothing
        Dim MultiColManualIGSTAmount As String = Nothing
        Dim MultiColManualCGSTAmount As String = Nothing
        Dim MultiColManualSGSTAmount As String = Nothing
        Dim MultiColManualCessAmount As String = Nothing
        Dim MultiColAutoGSTLedgerNames As String = Nothing
        Dim MultiColAutoGSTAmount As String = Nothing
        Dim MultiColAutoIGSTLedgerNames As String = Nothing
        Dim MultiColAutoIGSTAmount As String = Nothing
        Dim MultiColAutoCGSTLedgerNames As String = Nothing
        Dim MultiColAutoCSGTAmount As String = Nothing
        Dim MultiColAutoSGSTLedgerNames As String = Nothing
        Dim MultiColAutoSGSTAmount As String = Nothing
        Dim MultiColAutoCessLedgerName As String = Nothing
        Dim MultiColAutoCessAmount As String = Nothing

        ' These hold columns 52 to 55 (GSTIN, registration type, place of supply, sales
        ' reference), followed by the party, bill, cost-centre, bill-wise and inventory columns,
        ' in SELECT order.
        Dim GS As String = Nothing
        Dim GA_RT As String = Nothing
        Dim GST_PS As String = Nothing
        Dim SR As String = Nothing
        Dim TrnType As String = Nothing
        Dim PrtyName As String = Nothing
        Dim BuyerName As String = Nothing
        Dim BilDuDat As String = Nothing
        Dim InvcNum As String = Nothing
        Dim Entrdby As String = Nothing
        Dim Pan As String = Nothing
        Dim VatNo As String = Nothing
        Dim CST As String = Nothing
        Dim Add1 As String = Nothing
        Dim Country As String = Nothing
        Dim StateName As String = Nothing
        Dim Costcat As String = Nothing
        Dim Costcentre As String = Nothing
        Dim CCDebit As String = Nothing
        Dim CCCredit As String = Nothing
        Dim Billtype As String = Nothing
        Dim RefName As String = Nothing
        Dim Creditprd As String = Nothing
        Dim BWDebit As String = Nothing
        Dim BWCredit As String = Nothing
        Dim ItemName As String = Nothing
        Dim Rate As String = Nothing
        Dim Qty As String = Nothing
        Dim ItmLedger As String = Nothing
        Dim UOM As String = Nothing
        Dim Grdwn As String = Nothing
        Dim GSTLedgerOption As String = Nothing
        Dim IGSTLedgerOption As String = Nothing
        Dim CGSTLedgerOption As String = Nothing
        Dim SGSTLedgerOption As String = Nothing
        Dim CessLedgerOption As String = Nothing
        Dim Discount As String = Nothing
        Dim Roundoff As String = Nothing
        Dim DiscLedgOpt As String = Nothing
        Dim roundoffOpt As String = Nothing
        Dim DiscAmt As String = Nothing
        Dim RoundoffAMt As String = Nothing
        Dim fntype As String = Nothing

        Dim ConStr As String
        Dim j2tcon As New OleDbConnection
        Try
            ' The database file is located under GlobalVariable1.pfFolderPath. Open is outside the
            ' inner Try, so any failure to reach the file goes straight to the outer Catch and its
            ' message box.
            ConStr = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\E2TDB.mdb;Jet OLEDB:Database Password=;"
            j2tcon = New OleDbConnection(ConStr)
            j2tcon.Open()
            Dim sq As String = ""
            Try
                ' The "?" is a positional OLE DB placeholder: the name passed to AddWithValue is
                ' ignored and only the order in which parameters are added matters. The column
                ' order of this SELECT fixes the ordinals read below, so a column inserted in the
                ' middle shifts every later index.
                sq = "Select CompanyName ,VchDate , VoucherType ,VoucherNumber ,Ledgername ,GSTRateColType ,SingleGSTLedger ,SingleGSTAmountCol ,SingleIGSTLedger,SingleIGSTAmount ,SingleCGSTLedger ,SingleCGSTAmount ,SingleSGSTLedger ,SingleSGSTAmount ,SingleCessLedger ,SingleCessAmount ,MultipleTypeTrans ,SelectGSTLedgerName ,MultiRowManualGSTAmount ,MultiRowManualIGSTAmount ,MultiRowManualCGSTAmount ,MultiRowManualSGSTAmount ,MultiRowManualCessAmount ,MultiRowAutoGSTAmount ,MultiRowAutoIGSTAmount ,MultiRowAutoCGSTAmount ,MultiRowAutoSGSTAmount ,MultiRowAutoCessAmount ,MultiRowCGSTSGSTRateCol ,MultiRowGSTLedgerNames ,MultiRowCGSTLedgerNames ,MultiRowSGSTLedgerNames ,MultiRowCessLedgerNames ,MultiRowIGSTRateCol ,MultiRowIGSTGSTLedgerNames ,MultiRowIGSTLedgerNames ,MultiRowIGSTCessLedgerNames ,MultiColManualGSTAmount ,MultiColManualIGSTAmount ,MultiColManualCGSTAmount ,MultiColManualSGSTAmount ,MultiColManualCessAmount,MultiColAutoGSTLedgerNames ,MultiColAutoGSTAmount ,MultiColAutoIGSTLedgerNames ,MultiColAutoIGSTAmount ,MultiColAutoCGSTLedgerNames ,MultiColAutoCSGTAmount ,MultiColAutoSGSTLedgerNames ,MultiColAutoSGSTAmount ,MultiColAutoCessLedgerName ,MultiColAutoCessAmount ,GSTIN ,GSTRegType ,PlaceOfSupply ,SalesRefNo,TransType,PartyName,BuyerName,BillDueDate,InvoiceNo,EnteredBy,Pan,VatTinNo,CSTNo,Address1,Country,StateName,CostCategory,CostCentre,CCDebit,CCCredit,BillType,BillRefName,CreditPeriod,BWDebit,BWCredit,ItemName,Rate,Quantity,ItemLedger,UOM,Godown,SingleGSTLedgerOption,SingleIGSTLedgerOption,SingleCGSTLedgerOption,SingleSGSTLedgerOption,SingleCessLedgerOption,FunctionType  from SalesAndPurchaseConfiguration where CompanyName = ?"
                Dim comd As OleDbCommand = New OleDbCommand(sq)
                comd.Connection = j2tcon
                ' With nothing selected, SelectedItem is Nothing and ToString throws a
                ' NullReferenceException. That is not an OleDbException, so the inner Catch
                ' swallows it and every value stays Nothing.
                comd.Parameters.AddWithValue("@CompanyName", cb_selectConfigSettings.SelectedItem.ToString())
                Dim r As OleDbDataReader = comd.ExecuteReader
                ' Each matching row overwrites the same variables, so with duplicate CompanyName
                ' rows the last one returned wins; with no match the body never runs.
                While (r.Read())
                    ' ToString on a NULL column (DBNull) gives an empty string, so once a row
                    ' matches no value is Nothing, though any may be empty.
                    CompanyName = r.Item(0).ToString()
                    SelectVchDate = r.Item(1).ToString()
                    SelectVchType = r.Item(2).ToString()
                    SelectVchNumber = r.Item(3).ToString()
                    SelectLedgerName = r.Item(4).ToString()
                    ' Column 5 (GSTRateColType) is the value that selects the layout below, by the
                    ' exact text "Single" or "Multiple".
                    SingleMultiTrans = r.Item(5).ToString()
                    SingleGSTLedger = r.Item(6).ToString()
                    SingleGSTamt = r.Item(7).ToString()
                    SingleIGSTLedger = r.Item(8).ToString()
                    SingleIGSTAmt = r.Item(9).ToString()
                    SingleCGSTLedger = r.Item(10).ToString()
                    SingleCGSTamt = r.Item(11).ToString()
                    SingleSGSTLedger = r.Item(12).ToString()
                    SingleSGSTAmt = r.Item(13).ToString()
                    SingleCessLedger = r.Item(14).ToString()
                    SingleCessamt = r.Item(15).ToString()
                    ' Column 16 chooses between the rows and columns layouts; any value other than
                    ' "Rows", including empty, falls to the columns layout.
                    MultipleTransType = r.Item(16).ToString()
                    ' Column 17 (SelectGSTLedgerName) serves as the Manual or Auto entry type for
                    ' both the rows and the columns layouts.
                    MultiRowEntryType = r.Item(17).ToString()
                    MultiRowManualGSTAmount = r.Item(18).ToString()
                    MultiRowManualIGSTAmount = r.Item(19).ToString()
                    MultiRowManualCGSTAmount = r.Item(20).ToString()
                    MultiRowManualSGSTAmount = r.Item(21).ToString()
                    MultiRowManualCessAmount = r.Item(22).ToString()
                    MultiRowAutoGSTAmount = r.Item(23).ToString()
                    MultiRowAutoIGSTAmount = r.Item(24).ToString()
                    MultiRowAutoCGSTAmount = r.Item(25).ToString()
                    MultiRowAutoCSGTAmount = r.Item(26).ToString()
                    MultiRowAutoCessAmount = r.Item(27).ToString()
                    MultiRowCGSTSGSTRateCol = r.Item(28).ToString()
                    MultiRowGSTLedgerNames = r.Item(29).ToString()
                    MultiRowCGSTLedgerNames = r.Item(30).ToString()
                    MultiRowSGSTLedgername = r.Item(31).ToString()
                    MultiRowCessLedgername = r.Item(32).ToString()
                    MultiRowIGSTRatecol = r.Item(33).ToString()
                    MultiRowIGSTGSTLedgerNames = r.Item(34).ToString()
                    MultiRowIGSTLedgerNames = r.Item(35).ToString()
                    MultiRowIGSTCessLedgerName = r.Item(36).ToString()
                    MultiColManualGSTAmount = r.Item(37).ToString()
                    MultiColManualIGSTAmount = r.Item(38).ToString()
                    MultiColManualCGSTAmount = r.Item(39).ToString()
                    MultiColManualSGSTAmount = r.Item(40).ToString()
                    MultiColManualCessAmount = r.Item(41).ToString()
                    MultiColAutoGSTLedgerNames = r.Item(42).ToString()
                    MultiColAutoGSTAmount = r.Item(43).ToString()
                    MultiColAutoIGSTLedgerNames = r.Item(44).ToString()
                    MultiColAutoIGSTAmount = r.Item(45).ToString()
                    MultiColAutoCGSTLedgerNames = r.Item(46).ToString()
                    MultiColAutoCSGTAmount = r.Item(47).ToString()
                    MultiColAutoSGSTLedgerNames = r.Item(48).ToString()
                    MultiColAutoSGSTAmount = r.Item(49).ToString()
                    MultiColAutoCessLedgerName = r.Item(50).ToString()
                    MultiColAutoCessAmount = r.Item(51).ToString()

                    ' Ordinals 52 to 88 must keep the SELECT order. Index 60 (InvoiceNo) is read
                    ' into InvcNum, and index 88 (FunctionType) is the last of the 89 selected
                    ' columns.
                    GS = r.Item(52).ToString()
                    GA_RT = r.Item(53).ToString()
                    GST_PS = r.Item(54).ToString()
                    SR = r.Item(55).ToString()
                    TrnType = r.Item(56).ToString()
                    PrtyName = r.Item(57).ToString()
                    BuyerName = r.Item(58).ToString()
                    BilDuDat = r.Item(59).ToString()
                    InvcNum = r.Item(60).ToString()
                    Entrdby = r.Item(61).ToString()
                    Pan = r.Item(62).ToString()
                    VatNo = r.Item(63).ToString()
                    CST = r.Item(64).ToString()
                    Add1 = r.Item(65).ToString()
                    Country = r.Item(66).ToString()
                    StateName = r.Item(67).ToString()
                    Costcat = r.Item(68).ToString()
                    Costcentre = r.Item(69).ToString()
                    CCDebit = r.Item(70).ToString()
                    CCCredit = r.Item(71).ToString()
                    Billtype = r.Item(72).ToString()
                    RefName = r.Item(73).ToString()
                    Creditprd = r.Item(74).ToString()
                    BWDebit = r.Item(75).ToString()
                    BWCredit = r.Item(76).ToString()
                    ItemName = r.Item(77).ToString()
                    Rate = r.Item(78).ToString()
                    Qty = r.Item(79).ToString()
                    ItmLedger = r.Item(80).ToString()
                    UOM = r.Item(81).ToString()
                    Grdwn = r.Item(82).ToString()
                    GSTLedgerOption = r.Item(83).ToString()
                    IGSTLedgerOption = r.Item(84).ToString()
                    CGSTLedgerOption = r.Item(85).ToString()
                    SGSTLedgerOption = r.Item(86).ToString()
                    CessLedgerOption = r.Item(87).ToString()
                    fntype = r.Item(88).ToString()
                End While
                ' The connection is closed on both paths. A failed query is passed on to the outer
                ' Catch, which reports it. Any other failure is swallowed and filling continues
                ' with whatever was read so far, possibly nothing.
                j2tcon.Close()
            Catch ex As Exception
                j2tcon.Close()
                If TypeOf ex Is OleDbException Then Throw
            End Try

            ' Assigning Nothing clears the text box, so with no match the company name shows
            ' blank.
            txt_CompanyName.Text = CompanyName
            ' Each selection sits in its own Try. An exception from one setter, including one
            ' raised by a SelectedIndexChanged handler it triggers, therefore does not skip the
            ' remaining controls.
            Try
                cb_SelectDate.SelectedItem = SelectVchDate
            Catch ex As Exception

            End Try
            Try
                cb_VchType.SelectedItem = SelectVchType
            Catch ex As Exception

            End Try
            Try
                cb_VchNumber.SelectedItem = SelectVchNumber
            Catch ex As Exception

            End Try
            Try
                cb_LedgerName.SelectedItem = SelectLedgerName
            Catch ex As Exception

            End Try
            ' Removing and then re-adding TabPage3 ensures it is present and places it last among
            ' the tabs, whatever an earlier selection left behind.
            Try
                Try
                    TabControl1.TabPages.Remove(TabPage3)
                Catch ex As Exception
                End Try
                Try
                    TabControl1.TabPages.Add(TabPage3)
                Catch ex As Exception
                End Try
            Catch ex As Exception

            End Try
            ' In the single-entry layout, each tax's saved option says where its ledger comes
            ' from. "Column" ticks the option box and selects the ledger column. "Header" ticks
            ' the header box and selects the ledger value into the amount combo. "Manual" types
            ' the ledger name. Any other value, including empty, leaves the ledger controls
            ' untouched.
            If SingleMultiTrans = "Single" Then
                rb_SingleTrans.Checked = True
                Try
                    If GSTLedgerOption = "Column" Then
                        chk_GSTSalesOPtion.Checked = True
                        cb_GSTSales.SelectedItem = SingleGSTLedger
                    ElseIf GSTLedgerOption = "Header" Then
                        chk_GSTSalesasHeader.Checked = True
                        cb_CrAmt.SelectedItem = SingleGSTLedger
                    ElseIf GSTLedgerOption = "Manual" Then
                        txt_GSTSales.Text = SingleGSTLedger
                    End If
                    ' This runs after the branch for every option, so in the Header case it
                    ' replaces the value the branch just put into cb_CrAmt. The IGST, CGST, SGST
                    ' and cess blocks follow the same order with their own amount combos.
                    cb_CrAmt.SelectedItem = SingleGSTamt
                Catch ex As Exception

                End Try
                ' IGST, CGST, SGST and cess repeat the same three-way rule, each in its own Try,
                ' so a failure in one tax leaves the others filled.
                Try
                    If IGSTLedgerOption = "Column" Then
                        chk_IGSTOPtion.Checked = True
                        cb_IGSTLedger.SelectedItem = SingleIGSTLedger
                    ElseIf IGSTLedgerOption = "Header" Then
                        chk_IGSTAsLedger.Checked = True
                        cb_IGSTAmt.SelectedItem = SingleIGSTLedger
                    ElseIf IGSTLedgerOption = "Manual" Then
                        txt_IGSTLedger.Text = SingleIGSTLedger
                    End If
                    cb_IGSTAmt.SelectedItem = SingleIGSTAmt
                Catch ex As Exception

                End Try
                Try
                    If CGSTLedgerOption = "Column" Then
                        chk_CGSTOption.Checked = True
                        cb_CGSTLedger.SelectedItem = SingleCGSTLedger
                    ElseIf CGSTLedgerOption = "Header" Then
                        chk_CGSTasHeader.Checked = True
                        cb_CGSTAmt.SelectedItem = SingleCGSTLedger
                    ElseIf CGSTLedgerOption = "Manual" Then
                        txt_CGSTLedger.Text = SingleCGSTLedger
                    End If
                    cb_CGSTAmt.SelectedItem = SingleCGSTamt
                Catch ex As Exception
                End Try
                Try
                    If SGSTLedgerOption = "Column" Then
                        chk_SGSTOption.Checked = True
                        cb_SGSTLedger.SelectedItem = SingleSGSTLedger
                    ElseIf SGSTLedgerOption = "Header" Then
                        chk_SGSTAsLedger.Checked = True
                        cb_SGSTAmt.SelectedItem = SingleSGSTLedger
                    ElseIf SGSTLedgerOption = "Manual" Then
                        txt_SGSTLedger.Text = SingleSGSTLedger
                    End If
                    cb_SGSTAmt.SelectedItem = SingleSGSTAmt
                Catch ex As Exception

                End Try
                Try
                    If CessLedgerOption = "Column" Then
                        chk_OthersOption.Checked = True
                        cb_CessLedger.SelectedItem = SingleCessLedger
                    ElseIf CessLedgerOption = "Header" Then
                        chk_CessAsHeader.Checked = True
                        cb_CessAmt.SelectedItem = SingleCessLedger
                    ElseIf CessLedgerOption = "Manual" Then
                        txt_CessLedger.Text = SingleCessLedger
                    End If
                    cb_CessAmt.SelectedItem = SingleCessamt
                Catch ex As Exception

                End Try
                Try
                    If DiscLedgOpt = "Column" Then
                        chk_discountOption.Checked = True
                        cb_discountLedger.SelectedItem = DiscAmt
                    ElseIf DiscLedgOpt = "Header" Then
                        chk_discountAsHeader.Checked = True
                        cb_discountAmt.SelectedItem = DiscAmt
                    ElseIf DiscLedgOpt = "Manual" Then
                        txt_DiscountLedger.Text = DiscAmt
                    End If
                    cb_discountAmt.SelectedItem = Discount
                Catch ex As Exception

                End Try
                Try
                    If roundoffOpt = "Column" Then
                        chk_roundoffOption.Checked = True
                        cb_roundoffLedger.SelectedItem = RoundoffAMt
                    ElseIf roundoffOpt = "Header" Then
                        chk_roundoffAsHeader.Checked = True
                        cb_roundoffAmt.SelectedItem = RoundoffAMt
                    ElseIf roundoffOpt = "Manual" Then
                        txt_RoundOffLedger.Text = RoundoffAMt
                    End If
                    cb_roundoffAmt.SelectedItem = Roundoff
                Catch ex As Exception

                End Try
                ' Only one of the three entry groups is visible and docked to fill. The other two
                ' are hidden and their Dock is reset to None so they do not compete for the space,
                ' and every layout branch repeats this.
                Grp_SingleEntry.Visible = True
                Grp_SingleEntry.Dock = DockStyle.Fill

                grp_MultipleRowsEntry.Visible = False
                grp_MultipleRowsEntry.Dock = DockStyle.None

                grp_MultipleColumnsEntry.Visible = False
                grp_MultipleColumnsEntry.Dock = DockStyle.None

            ElseIf SingleMultiTrans = "Multiple" Then
                rb_MultipleTrans.Checked = True

                ' The rows layout keeps one amount column per tax and spreads ledgers by rate in
                ' two grids.
                If MultipleTransType = "Rows" Then
                    rb_MultipleRows.Checked = True
                    Grp_SingleEntry.Visible = False
                    Grp_SingleEntry.Dock = DockStyle.None

                    grp_MultipleRowsEntry.Visible = True
                    grp_MultipleRowsEntry.Dock = DockStyle.Fill

                    grp_MultipleColumnsEntry.Visible = False
                    grp_MultipleColumnsEntry.Dock = DockStyle.None

                    ' In the rows layout, any entry type other than "Manual", including empty, is
                    ' treated as Auto.
                    If MultiRowEntryType = "Manual" Then
                        rb_ManualEntry.Checked = True

                        cb_GSTSalesAmt2.SelectedItem = MultiRowManualGSTAmount
                        cb_IGSTAmt2.SelectedItem = MultiRowManualIGSTAmount
                        cb_CGSTAmt2.SelectedItem = MultiRowManualCGSTAmount
                        cb_SGSTAmt2.SelectedItem = MultiRowManualSGSTAmount
                        cb_CessAmt2.SelectedItem = MultiRowManualCessAmount


                    Else

                        ' Auto entry also restores the rate columns used to split amounts into
                        ' CGST/SGST and IGST ledgers, and the ledger names for each rate go into
                        ' the two grids below.
                        rb_AutoEntry.Checked = True
                        cb_GSTSalesAmt2.SelectedItem = MultiRowAutoGSTAmount
                        cb_IGSTAmt2.SelectedItem = MultiRowAutoIGSTAmount
                        cb_CGSTAmt2.SelectedItem = MultiRowAutoCGSTAmount
                        cb_SGSTAmt2.SelectedItem = MultiRowAutoCSGTAmount
                        cb_CessAmt2.SelectedItem = MultiRowAutoCessAmount
                        cb_ColumnToSegragateCGSTSGST.SelectedItem = MultiRowCGSTSGSTRateCol

                        ' Each "*"-separated part goes to the grid row with the same index:
                        ' "A*B*C" writes A, B and C to column 1 of rows 0, 1 and 2. If the grid
                        ' has only two rows, Rows(2) throws, the Catch ends this block, and rows 0
                        ' and 1 keep A and B. An empty saved string still yields one empty part,
                        ' which blanks row 0.
                        Try
                            Dim separators As String() = MultiRowGSTLedgerNames.Split("*"c)
                            For index As Integer = 0 To separators.Count - 1
                                dgv_SegrgatedDataCGSTSGST.Rows(index).Cells(1).Value = separators(index)

                            Next

                        Catch ex As Exception

                        End Try
                        ' Columns 2, 3 and 4 of the same grid take the CGST, SGST and cess ledger
                        ' lists by the same index-for-index rule, and column 0 is not written
                        ' here.
                        Try
                            Dim separators As String() = MultiRowCGSTLedgerNames.Split("*"c)
                            For index As Integer = 0 To separators.Count - 1
                                dgv_SegrgatedDataCGSTSGST.Rows(index).Cells(2).Value = separators(index)

                            Next

                        Catch ex As Exception

                        End Try
                        Try
                            Dim separators As String() = MultiRowSGSTLedgername.Split("*"c)
                            For index As Integer = 0 To separators.Count - 1
                                dgv_SegrgatedDataCGSTSGST.Rows(index).Cells(3).Value = separators(index)

                            Next

                        Catch ex As Exception

                        End Try
                        Try
                            Dim separators As String() = MultiRowCessLedgername.Split("*"c)
                            For index As Integer = 0 To separators.Count - 1
                                dgv_SegrgatedDataCGSTSGST.Rows(index).Cells(4).Value = separators(index)

                            Next

                        Catch ex As Exception

                        End Try
                        ' This selection and the combo selections above are not in a Try of their
                        ' own, so a failure here goes to the outer Catch and skips everything
                        ' still to be filled.
                        cb_ColumnToSegragateIGST.SelectedItem = MultiRowIGSTRatecol
                        ' The IGST grid uses columns 1 to 3 for its GST, IGST and cess ledger
                        ' lists, again matching part index to row index.
                        Try
                            Dim separators As String() = MultiRowIGSTGSTLedgerNames.Split("*"c)
                            For index As Integer = 0 To separators.Count - 1
                                dgv_SegrgatedDataIGST.Rows(index).Cells(1).Value = separators(index)

                            Next

                        Catch ex As Exception

                        End Try
                        Try
                            Dim separators As String() = MultiRowIGSTLedgerNames.Split("*"c)
                            For index As Integer = 0 To separators.Count - 1
                                dgv_SegrgatedDataIGST.Rows(index).Cells(2).Value = separators(index)

                            Next

                        Catch ex As Exception

                        End Try
                        Try
                            Dim separators As String() = MultiRowIGSTCessLedgerName.Split("*"c)
                            For index As Integer = 0 To separators.Count - 1
                                dgv_SegrgatedDataIGST.Rows(index).Cells(3).Value = separators(index)

                            Next

                        Catch ex As Exception

                        End Try
                    End If
                Else
                    ' The columns layout is reached for any MultipleTransType other than "Rows".
                    rb_MultipleColumns.Checked = True

                    Grp_SingleEntry.Visible = False
                    Grp_SingleEntry.Dock = DockStyle.None


                    grp_MultipleRowsEntry.Visible = False
                    grp_MultipleRowsEntry.Dock = DockStyle.None


                    grp_MultipleColumnsEntry.Visible = True
                    grp_MultipleColumnsEntry.Dock = DockStyle.Fill

                    ' Only "Manual" and "Auto" act here; any other entry type sets the layout but
                    ' leaves the entry radio buttons and the grid unchanged.
                    If MultiRowEntryType = "Manual" Then
                        rb_ManualEntry.Checked = True
                        ' Each call fills the AmountColumns cells of the rows carrying that
                        ' AmountType label, which must match the grid's text exactly.
                        FillMultiColManualAmounts("GST Sales Amt", MultiColManualGSTAmount)
                        FillMultiColManualAmounts("IGST Amt", MultiColManualIGSTAmount)
                        FillMultiColManualAmounts("CGST Amt", MultiColManualCGSTAmount)
                        FillMultiColManualAmounts("SGST Amt", MultiColManualSGSTAmount)
                        FillMultiColManualAmounts("Cess Amt", MultiColManualCessAmount)

                    ElseIf MultiRowEntryType = "Auto" Then
                        rb_AutoEntry.Checked = True
                        ' Ledger names are matched to rows by label, not by index. Each part goes
                        ' to the first "GST Sales Amt" row whose LedgerName is still empty, then
                        ' Exit For moves on to the next part. Because filled rows stop matching,
                        ' parts land in row order. For example, "A**B" splits into A, "", B: row
                        ' one gets A, row two gets the empty part and still counts as empty, so B
                        ' then overwrites it. Parts beyond the number of empty matching rows are
                        ' dropped.
                        Try
                            Dim separators As String() = MultiColAutoGSTLedgerNames.Split("*"c)
                            For index As Integer = 0 To separators.Count - 1
                                For rowCount As Integer = 0 To dgv_MutlipleColumnsEntry.Rows.Count - 1
                                    ' And does not short-circuit, so both cells are read. Rows
                                    ' that already hold a ledger name from an earlier selection
                                    ' are skipped, so switching configuration without clearing the
                                    ' grid fills only the rows that are still empty.
                                    If dgv_MutlipleColumnsEntry.Rows(rowCount).Cells("AmountType").Value = "GST Sales Amt" And dgv_MutlipleColumnsEntry.Rows(rowCount).Cells("LedgerName").Value = "" Then
                                        dgv_MutlipleColumnsEntry.Rows(rowCount).Cells("LedgerName").Value = separators(index)
                                        Exit For
                                    End If
                                Next
                            Next

                        Catch ex As Exception

                        End Try
                        ' The IGST, CGST, SGST and cess lists repeat the same first-empty-row
                        ' search under their own AmountType labels.
                        Try
                            Dim separators As String() = MultiColAutoIGSTLedgerNames.Split("*"c)
                            For index As Integer = 0 To separators.Count - 1
                                For rowCount As Integer = 0 To dgv_MutlipleColumnsEntry.Rows.Count - 1
                                    If dgv_MutlipleColumnsEntry.Rows(rowCount).Cells("AmountType").Value = "IGST Amt" And dgv_MutlipleColumnsEntry.Rows(rowCount).Cells("LedgerName").Value = "" Then
                                        dgv_MutlipleColumnsEntry.Rows(rowCount).Cells("LedgerName").Value = separators(index)
                                        Exit For
                                    End If
                                Next
                            Next

                        Catch ex As Exception

                        End Try
                        Try
                            Dim separators As String() = MultiColAutoCGSTLedgerNames.Split("*"c)
                            For index As Integer = 0 To separators.Count - 1
                                For rowCount As Integer = 0 To dgv_MutlipleColumnsEntry.Rows.Count - 1
                                    If dgv_MutlipleColumnsEntry.Rows(rowCount).Cells("AmountType").Value = "CGST Amt" And dgv_MutlipleColumnsEntry.Rows(rowCount).Cells("LedgerName").Value = "" Then
                                        dgv_MutlipleColumnsEntry.Rows(rowCount).Cells("LedgerName").Value = separators(index)
                                        Exit For
                                    End If
                                Next
                            Next

                        Catch ex As Exception

                        End Try
                        Try
                            Dim separators As String() = MultiColAutoSGSTLedgerNames.Split("*"c)
                            For index As Integer = 0 To separators.Count - 1
                                For rowCount As Integer = 0 To dgv_MutlipleColumnsEntry.Rows.Count - 1
                                    If dgv_MutlipleColumnsEntry.Rows(rowCount).Cells("AmountType").Value = "SGST Amt" And dgv_MutlipleColumnsEntry.Rows(rowCount).Cells("LedgerName").Value = "" Then
                                        dgv_MutlipleColumnsEntry.Rows(rowCount).Cells("LedgerName").Value = separators(index)
                                        Exit For
                                    End If
                                Next
                            Next

                        Catch ex As Exception

                        End Try
                        Try
                            Dim separators As String() = MultiColAutoCessLedgerName.Split("*"c)
                            For index As Integer = 0 To separators.Count - 1
                                For rowCount As Integer = 0 To dgv_MutlipleColumnsEntry.Rows.Count - 1
                                    If dgv_MutlipleColumnsEntry.Rows(rowCount).Cells("AmountType").Value = "Cess Amt" And dgv_MutlipleColumnsEntry.Rows(rowCount).Cells("LedgerName").Value = "" Then
                                        dgv_MutlipleColumnsEntry.Rows(rowCount).Cells("LedgerName").Value = separators(index)
                                        Exit For
                                    End If
                                Next
                            Next

                        Catch ex As Exception

                        End Try
                    End If

                End If

            End If
            ' The fill button is shown even when no configuration row matched.
            btn_FillData.Visible = True

            ' The extra-details tab is shown only when at least one of GSTIN, registration type,
            ' place of supply or sales reference was saved. Since <> treats Nothing as empty, no
            ' match leaves the tab as it was.
            If GS <> "" Or GA_RT <> "" Or GST_PS <> "" Or SR <> "" Then
                Try
                    Try
                        ' Removing first keeps TabPage1 from being added twice and moves it to the
                        ' end. If Add throws, the hide of btn_AdditionalDetails is skipped and the
                        ' button stays visible.
                        TabControl1.TabPages.Remove(TabPage1)
                    Catch ex As Exception
                    End Try
                    TabControl1.TabPages.Add(TabPage1)
                    btn_AdditionalDetails.Visible = False
                Catch ex As Exception

                End Try
                ' These four selections are outside any inner Try, so a failure reaches the outer
                ' Catch. cb_GSTIN, cb_GSTRegType and cb_PlaceOfSupply are selected again below
                ' inside their own Try blocks.
                cb_GSTIN.SelectedItem = GS
                cb_GSTRegType.SelectedItem = GA_RT
                cb_PlaceOfSupply.SelectedItem = GST_PS
                cb_SalesRefNo.SelectedItem = SR

            End If
            ' The remaining fields apply to every layout and are set one by one, each failure
            ' isolated from the rest.
            Try
                cb_TransType.SelectedItem = TrnType
            Catch ex As Exception

            End Try
            Try
                cb_PartyName.SelectedItem = PrtyName
            Catch ex As Exception

            End Try

            Try
                cb_BuyerName.SelectedItem = BuyerName
            Catch ex As Exception

            End Try

            Try
                cb_BillDueDate.SelectedItem = BilDuDat
            Catch ex As Exception

            End Try
            Try
                cb_EnteredBy.SelectedItem = Entrdby
            Catch ex As Exception

            End Try
            Try
                cb_GSTIN.SelectedItem = GS
            Catch ex As Exception

            End Try
            Try
                cb_GSTRegType.SelectedItem = GA_RT
            Catch ex As Exception

            End Try
            Try
                cb_Pan.SelectedItem = Pan
            Catch ex As Exception

            End Try
            Try
                cb_VatTinNo.SelectedItem = VatNo
            Catch ex As Exception

            End Try
            Try
                cb_CSTNo.SelectedItem = CST
            Catch ex As Exception

            End Try
            Try
                cb_Address1.SelectedItem = Add1
            Catch ex As Exception

            End Try
            Try
                cb_Country.SelectedItem = Country
            Catch ex As Exception

            End Try
            Try
                cb_StateName.SelectedItem = StateName
            Catch ex As Exception

            End Try
            Try
                cb_PlaceOfSupply.SelectedItem = GST_PS
            Catch ex As Exception

            End Try
            Try
                cb_Category.SelectedItem = Costcat
            Catch ex As Exception

            End Try
            Try
                cb_CostCentre.SelectedItem = Costcentre
            Catch ex As Exception

            End Try
            Try
                cb_CCDebit.SelectedItem = CCDebit
            Catch ex As Exception

            End Try
            Try
                cb_CCCredit.SelectedItem = CCCredit
            Catch ex As Exception

            End Try
            Try
                cb_BillType.SelectedItem = Billtype
            Catch ex As Exception

            End Try
            Try
                cb_RefName.SelectedItem = RefName
            Catch ex As Exception

            End Try
            Try
                cb_CreditPeriod.SelectedItem = Creditprd
            Catch ex As Exception

            End Try
            Try
                cb_BWDebit.SelectedItem = BWDebit
            Catch ex As Exception

            End Try
            Try
                cb_BWCredit.SelectedItem = BWCredit
            Catch ex As Exception

            End Try
            Try
                cb_ItemName.SelectedItem = ItemName
            Catch ex As Exception

            End Try
            Try
                cb_LedgerItem.SelectedItem = ItmLedger
            Catch ex As Exception

            End Try
            Try
                cb_UOM.SelectedItem = UOM
            Catch ex As Exception

            End Try
            Try
                cb_Rate.SelectedItem = Rate
            Catch ex As Exception

            End Try
            Try
                cb_Qty.SelectedItem = Qty
            Catch ex As Exception

            End Try
            Try
                cb_Godown.SelectedItem = Grdwn
            Catch ex As Exception

            End Try
            Try

                ' FunctionType picks one of four radio buttons by exact text; any other value,
                ' including empty, leaves the current choice as it is.
                If fntype = "Sales" Then
                    rb_Sales.Checked = True
                ElseIf fntype = "Sales&Purchase" Then
                    RB_Sales_Purchase.Checked = True
                ElseIf fntype = "Sales&Return" Then
                    RB_Sales_Return.Checked = True
                ElseIf fntype = "DeliveryNote" Then
                    Rb_DeliveryNote.Checked = True
                End If
            Catch ex As Exception

            End Try
            ' EndPrb is called here and again in the outer Catch, so it runs on both paths.
            ' Failures swallowed by the inner Try blocks still end on this success path.
            GlobalVariable1.EndPrb()
        Catch ex As Exception
            ' Only exceptions that escape the per-control Try blocks arrive here: failures to open
            ' the connection, OleDbExceptions passed on from the query, and the unguarded
            ' selections in the multiple layouts.
            GlobalVariable1.EndPrb()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' Writes the "*"-joined saved amount columns, in order, to the grid rows of the given AmountType.
    Private Sub FillMultiColManualAmounts(amountType As String, saved As String)
        ' Appending "" turns a Nothing argument into an empty string, so Split returns one empty
        ' part rather than throwing.
        Dim parts As String() = (saved & "").Split("*"c)
        Dim part As Integer = 0
        ' Rows are scanned top to bottom and only those whose AmountType equals the label take
        ' part, so the order of the matching rows decides which part each receives.
        For rowc As Integer = 0 To dgv_MutlipleColumnsEntry.Rows.Count - 1
            If dgv_MutlipleColumnsEntry.Rows(rowc).Cells("AmountType").Value = amountType Then
                ' part is incremented before use, so the first matching row receives parts(1) and
                ' parts(0) is never written. For example, "*X*Y" splits into "", X, Y; the first
                ' two matching rows get X and Y, and a third keeps its value.
                part += 1
                ' The bound check stops at the last part, and leftover rows keep their
                ' AmountColumns value. An empty saved string, which is one part, writes nothing.
                If part < parts.Length Then dgv_MutlipleColumnsEntry.Rows(rowc).Cells("AmountColumns").Value = parts(part)
            End If
        Next
    End Sub

End Class
