' Loads a saved receipt and payment column mapping into this form when a company is chosen, and
' handles the form's smaller UI reactions. The selection handler reads the company's row from
' ReceiptAndPaymentConfiguration in an Access database under pfFolderPath and copies its 37
' columns into locals. It then closes the connection and pushes those values into check boxes,
' radio buttons and combos, guarding most combos one by one so that one failure does not stop the
' rest. The cost-centre and bill-wise check boxes show their groups and pre-select combo items by
' keyword, and reset the combos when cleared. The other handlers switch the date input mode,
' enable or disable the CC debit combo, open modal dialogs, and close combo drop-downs on key
' presses.
Imports System.ComponentModel
Imports System.Math
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class Frm_ConvertRcptAndPymtData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs each time the user picks a company name in cb_selectConfigSettings. The picked text is
    ''' the only lookup key, so the stored CompanyName must match it exactly as the database
    ''' compares it. Database work is done first and the connection is closed before any control is
    ''' touched, so control events raised by the restores run with the database already released.
    ''' </summary>
    Private Sub Cb_selectConfigSettings_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_selectConfigSettings.SelectedIndexChanged
        ' The progress display is shown before the database is opened. EndPrb is reached at the
        ' end of the successful path and in the outer Catch.
        WINCER_PF.processThread.Show("Loading settings...Please wait")
        ' Every mapping value starts as Nothing. If the query returns no row, they stay Nothing.
        ' VB string comparison treats Nothing like an empty string, so every If below is false and
        ' those controls keep their current state instead of throwing.
        Dim compname As String = Nothing
        Dim dateCol As String = Nothing
        Dim vchnocol As String = Nothing
        Dim vchtypeCol As String = Nothing
        Dim vchSplitTypeCol As String = Nothing
        Dim BnkOrCashCol As String = Nothing
        Dim bnknmeCol As String = Nothing
        Dim CrDrcol As String = Nothing
        Dim amtcol As String = Nothing
        Dim amount1 As String = Nothing
        Dim amount2 As String = Nothing
        Dim trscnTypeCol As String = Nothing
        Dim ptynmeCol As String = Nothing
        Dim BuyrNmeCol As String = Nothing
        Dim billduedateCol As String = Nothing
        Dim SalrefnoCol As String = Nothing
        Dim EnteredCol As String = Nothing
        Dim gstinCol As String = Nothing
        Dim gsttypeCol As String = Nothing
        Dim PanCol As String = Nothing
        Dim VatTinCol As String = Nothing
        Dim CSTCol As String = Nothing
        Dim AddressCol As String = Nothing
        Dim CountryCol As String = Nothing
        Dim StateCol As String = Nothing
        Dim PlceofSuppCol As String = Nothing
        Dim CatoryCol As String = Nothing
        Dim CstCntreCol As String = Nothing
        Dim CCDrCol As String = Nothing
        Dim CCCrCol As String = Nothing
        Dim BilltypeCol As String = Nothing
        Dim RefnameCol As String = Nothing
        Dim CrdtprdCol As String = Nothing
        Dim BwDrCol As String = Nothing
        Dim BwCrCol As String = Nothing
        Try

            Dim connect As New OleDbConnection
            ' The database path is pfFolderPath followed by a fixed relative path. If Open fails,
            ' the exception goes straight to the outer Catch, which ends the progress display and
            ' shows the message; the connection was never opened, so there is nothing to close.
            connect = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & pfFolderPath & "\WINCER\T_CAAT\E2TDB.mdb" & ";Jet OLEDB:Database Password=" & ";")
            connect.Open()
            Dim Str As String = ""
            Try
                ' The order of this SELECT list fixes the ordinals read below, from 0 for
                ' CompanyName to 36 for BWCredit. Inserting, removing or reordering a column here
                ' means renumbering every reader.Item call to match.
                Str = "Select CompanyName,VchDate,VoucherNumber,VoucherType,VoucherTypeColumn,BankOrCash,BankNameCol,BankOrCashCol,PartyLedgerName,TypeOfAmount,Amountcol,ReceiptAmountCol,PaymentAmountCol,TransType,PartyName,BuyerName,BillDueDate,InvoiceNo,EnteredBy,GSTIN,GSTRegType,Pan,VatTinNo,CSTNo,Address1,Country,StateName,PlaceOfSupply,CostCategory,CostCentre,CCDebit,CCCredit,BillType,BillRefName,CreditPeriod,BWDebit,BWCredit from ReceiptAndPaymentConfiguration where CompanyName = ?"
                Dim command As New OleDbCommand(Str)
                command.Connection = connect
                ' OLE DB binds "?" placeholders by position, not by name. With no company
                ' selected, SelectedItem is Nothing and ToString throws; the Catch below then
                ' closes the connection and passes the error on.
                command.Parameters.AddWithValue("@CompanyName", cb_selectConfigSettings.SelectedItem.ToString)
                ' The reader is read to the end. If several rows share the company name, each row
                ' overwrites the locals, so the last row returned wins.
                Dim reader As OleDbDataReader = command.ExecuteReader
                While reader.Read
                    ' ToString on a NULL column yields an empty string, not Nothing, so a stored
                    ' NULL behaves like an unset value in the string tests below.
                    compname = reader.Item(0).ToString
                    dateCol = reader.Item(1).ToString
                    vchnocol = reader.Item(2).ToString
                    vchtypeCol = reader.Item(3).ToString
                    vchSplitTypeCol = reader.Item(4).ToString
                    BnkOrCashCol = reader.Item(5).ToString
                    bnknmeCol = reader.Item(6).ToString
                    Dim bnkcashCol As String = Nothing
                    bnkcashCol = reader.Item(7).ToString
                    Dim ptylgreCol As String = Nothing
                    ptylgreCol = reader.Item(8).ToString
                    ' TypeOfAmount (ordinal 9) chooses between one amount column (ordinal 10) and
                    ' a separate receipt and payment pair (ordinals 11 and 12); see the CrDrcol
                    ' branch further down.
                    CrDrcol = reader.Item(9).ToString
                    amtcol = reader.Item(10).ToString
                    amount1 = reader.Item(11).ToString
                    amount2 = reader.Item(12).ToString
                    trscnTypeCol = reader.Item(13).ToString
                    ptynmeCol = reader.Item(14).ToString
                    BuyrNmeCol = reader.Item(15).ToString
                    billduedateCol = reader.Item(16).ToString
                    SalrefnoCol = reader.Item(17).ToString
                    EnteredCol = reader.Item(18).ToString
                    gstinCol = reader.Item(19).ToString
                    gsttypeCol = reader.Item(20).ToString
                    PanCol = reader.Item(21).ToString
                    VatTinCol = reader.Item(22).ToString
                    CSTCol = reader.Item(23).ToString
                    AddressCol = reader.Item(24).ToString
                    CountryCol = reader.Item(25).ToString
                    StateCol = reader.Item(26).ToString
                    PlceofSuppCol = reader.Item(27).ToString
                    CatoryCol = reader.Item(28).ToString
                    CstCntreCol = reader.Item(29).ToString
                    CCDrCol = reader.Item(30).ToString
                    CCCrCol = reader.Item(31).ToString
                    BilltypeCol = reader.Item(32).ToString
                    RefnameCol = reader.Item(33).ToString
                    CrdtprdCol = reader.Item(34).ToString
                    BwDrCol = reader.Item(35).ToString
                    BwCrCol = reader.Item(36).ToString

                End While
                ' The connection closes on the normal path before any UI work, so a failure in a
                ' later restore never leaves it open.
                connect.Close()
            Catch ex As Exception
                ' Closing here and then rethrowing sends query or read errors to the outer Catch
                ' with the connection already released. Throw without an argument keeps the
                ' original stack trace.
                connect.Close()
                Throw
            End Try

            ' Assigning Nothing to a TextBox's Text leaves the box empty, so an unmatched company
            ' clears the name field.
            txt_CompanyName.Text = compname
            ' Each empty Try/Catch around a combo restore confines a failure to that one combo.
            ' The remaining fields are still restored and no message is shown for it.
            Try
                cb_SelectDate.SelectedItem = dateCol
            Catch ex As Exception

            End Try
            Try
                cb_VchNumber.SelectedItem = vchnocol
            Catch ex As Exception

            End Try

            ' Only the three stored strings below are recognised, compared case-sensitively. Each
            ' branch sets both boxes to the stored state. The split column is restored
            ' only for "Payments and Receipts".
            If vchtypeCol = "Receipts" Then
                chk_Receipts.Checked = True
                chk_Payments.Checked = False
            ElseIf vchtypeCol = "Payments" Then
                chk_Payments.Checked = True
                chk_Receipts.Checked = False
            ElseIf vchtypeCol = "Payments and Receipts" Then
                chk_Receipts.Checked = True
                chk_Payments.Checked = True
                Try
                    cb_SplitVchTypeCol.SelectedItem = vchSplitTypeCol
                Catch ex As Exception

                End Try

            End If
            ' These bank and cash assignments and the amount assignments below sit outside the
            ' per-field Try blocks. An exception here jumps to the outer Catch and skips every
            ' later restore; the outer Catch then calls EndPrb.
            If BnkOrCashCol = "Bank" Then
                chk_Bank.Checked = True
                chk_Cash.Checked = False
                cb_BankName.SelectedItem = bnknmeCol
            End If
            If BnkOrCashCol = "Cash" Then
                chk_Cash.Checked = True
                chk_Bank.Checked = False
                cb_BankName.SelectedItem = bnknmeCol
            End If
            If BnkOrCashCol = "Bank and Cash" Then
                chk_Bank.Checked = True
                chk_Cash.Checked = True
                cb_BankName.SelectedItem = bnknmeCol
            End If
            ' With TypeOfAmount "Single", only cb_Amt1 is set, from Amountcol, and cb_Amt2 keeps
            ' whatever it held. With "Multiple", cb_Amt1 takes ReceiptAmountCol and cb_Amt2 takes
            ' PaymentAmountCol. Any other value changes neither radio button nor amount combo.
            If CrDrcol = "Single" Then
                rb_SingleCredit.Checked = True
                cb_Amt1.SelectedItem = amtcol

            ElseIf CrDrcol = "Multiple" Then
                rb_MultipleCredit.Checked = True
                cb_Amt1.SelectedItem = amount1
                cb_Amt2.SelectedItem = amount2

            End If
            Try
                cb_TransType.SelectedItem = trscnTypeCol
            Catch ex As Exception

            End Try

            ' The party, buyer, bill, GST, tax-number and address restores follow the same
            ' per-field pattern and may be reordered freely, because none depends on another.
            Try
                cb_PartyName.SelectedItem = ptynmeCol
            Catch ex As Exception

            End Try

            Try
                cb_BuyerName.SelectedItem = BuyrNmeCol
            Catch ex As Exception

            End Try

            Try
                cb_BillDueDate.SelectedItem = billduedateCol
            Catch ex As Exception

            End Try

            Try
                cb_SalesRefNo.SelectedItem = SalrefnoCol
            Catch ex As Exception

            End Try

            Try
                cb_EnteredBy.SelectedItem = EnteredCol
            Catch ex As Exception

            End Try

            Try
                cb_GSTIN.SelectedItem = gstinCol
            Catch ex As Exception

            End Try

            Try
                cb_GSTRegType.SelectedItem = gsttypeCol
            Catch ex As Exception

            End Try

            Try
                cb_Pan.SelectedItem = PanCol
            Catch ex As Exception

            End Try

            Try
                cb_VatTinNo.SelectedItem = VatTinCol
            Catch ex As Exception

            End Try

            Try
                cb_CSTNo.SelectedItem = CSTCol
            Catch ex As Exception

            End Try


            Try
                cb_Address1.SelectedItem = AddressCol
            Catch ex As Exception

            End Try

            Try
                cb_Country.SelectedItem = CountryCol
            Catch ex As Exception

            End Try

            Try
                cb_StateName.SelectedItem = StateCol
            Catch ex As Exception

            End Try

            Try
                cb_PlaceOfSupply.SelectedItem = PlceofSuppCol
            Catch ex As Exception

            End Try
            ' These cost-centre and bill-wise combos are restored whatever the state of
            ' chk_CostCentreDetails and chk_BillWiseDetails. Ticking either box later runs its
            ' handler, which overwrites these selections with the first keyword match, where one
            ' exists.
            Try
                cb_Category.SelectedItem = CatoryCol
            Catch ex As Exception

            End Try
            Try
                cb_CostCentre.SelectedItem = CstCntreCol
            Catch ex As Exception

            End Try
            Try
                cb_CCDebit.SelectedItem = CCDrCol
            Catch ex As Exception

            End Try
            Try
                cb_CCCredit.SelectedItem = CCCrCol
            Catch ex As Exception

            End Try

            Try
                cb_BillType.SelectedItem = BilltypeCol
            Catch ex As Exception

            End Try
            Try
                cb_RefName.SelectedItem = RefnameCol
            Catch ex As Exception

            End Try
            Try
                cb_CreditPeriod.SelectedItem = CrdtprdCol
            Catch ex As Exception

            End Try
            Try
                cb_BWDebit.SelectedItem = BwDrCol
            Catch ex As Exception

            End Try
            Try
                cb_BWCredit.SelectedItem = BwCrCol
            Catch ex As Exception

            End Try
            ' EndPrb is reached here only after every restore has been attempted. Errors caught by
            ' the per-field Try blocks never reach the outer Catch.
            EndPrb()

        Catch ex As Exception
            EndPrb()
            ' The user sees only the exception's message text, after the progress display has
            ' ended.
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Puts TabPage1 into TabControl1, switches to it, and hides the button. Hiding the button
    ''' keeps this handler from adding the same page a second time. Any exception is swallowed, and
    ''' the button then stays visible.
    ''' </summary>
    Private Sub Btn_AdditionalDetails_Click_1(sender As Object, e As EventArgs) Handles btn_AdditionalDetails.Click
        Try
            TabControl1.TabPages.Add(TabPage1)

            TabControl1.SelectedTab = TabPage1
            btn_AdditionalDetails.Visible = False
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Checking the box shows Grp_CostCentres and tries to guess each of the four cost-centre
    ''' columns from the combo items. Unchecking hides the group and returns the combos to their
    ''' first items.
    ''' </summary>
    Private Sub Chk_CostCentreDetails_CheckedChanged(sender As Object, e As EventArgs) Handles chk_CostCentreDetails.CheckedChanged
        If chk_CostCentreDetails.Checked = True Then
            Grp_CostCentres.Visible = True
            Try
                ' Each guess picks the first item whose lower-cased text contains the keyword;
                ' later matches are ignored. For example, items "Date", "Cost Category", "Sub
                ' Category" select index 1. With no match the current selection is kept.
                For s As Integer = 0 To cb_Category.Items.Count - 1
                    Dim comparingcontent As String = ""
                    comparingcontent = LCase(cb_Category.Items.Item(s).ToString)
                    If comparingcontent.Contains(LCase("Category")) = True Then
                        cb_Category.SelectedIndex = s
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try

            Try
                For s As Integer = 0 To cb_CostCentre.Items.Count - 1
                    Dim comparingcontent As String = ""
                    comparingcontent = LCase(cb_CostCentre.Items.Item(s).ToString)
                    If comparingcontent.Contains(LCase("Centre")) = True Then
                        cb_CostCentre.SelectedIndex = s
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try

            Try
                ' Both spellings are tested on each item before moving to the next, so item order
                ' decides the result. Given "CC Debit Amt" at index 2 and "CCDebit" at index 5,
                ' index 2 is chosen, because it matches the spaced form first.
                For s As Integer = 0 To cb_CCDebit.Items.Count - 1
                    Dim comparingcontent As String = ""
                    comparingcontent = LCase(cb_CCDebit.Items.Item(s).ToString)
                    If comparingcontent.Contains(LCase("CCDebit")) = True Then
                        cb_CCDebit.SelectedIndex = s
                        Exit For
                    ElseIf comparingcontent.Contains(LCase("CC Debit")) = True Then
                        cb_CCDebit.SelectedIndex = s
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try

            Try
                For s As Integer = 0 To cb_CCCredit.Items.Count - 1
                    Dim comparingcontent As String = ""
                    comparingcontent = LCase(cb_CCCredit.Items.Item(s).ToString)
                    If comparingcontent.Contains(LCase("CCCredit")) = True Then
                        cb_CCCredit.SelectedIndex = s
                        Exit For
                    ElseIf comparingcontent.Contains(LCase("CC Credit")) = True Then
                        cb_CCCredit.SelectedIndex = s
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try
        Else
            Grp_CostCentres.Visible = False
            ' Unchecking resets each combo that holds items to its first item; an empty one is
            ' left as it is.
            If cb_Category.Items.Count > 0 Then cb_Category.SelectedIndex = 0
            If cb_CostCentre.Items.Count > 0 Then cb_CostCentre.SelectedIndex = 0
            If cb_CCDebit.Items.Count > 0 Then cb_CCDebit.SelectedIndex = 0
            If cb_CCCredit.Items.Count > 0 Then cb_CCCredit.SelectedIndex = 0
            ' If the box was checked, clearing it raises its CheckedChanged handler below, which
            ' re-enables cb_CCDebit. This keeps the combo usable for the next time the group is
            ' shown.
            Chk_Dr_Amt_as_CC_DR.Checked = False
        End If
    End Sub


    ''' <summary>
    ''' Mirrors the cost-centre handler for the five bill-wise combos. Checking shows Grp_BillWise
    ''' and guesses each column by keyword; unchecking hides the group and resets each non-empty
    ''' combo to index 0.
    ''' </summary>
    Private Sub Chk_BillWiseDetails_CheckedChanged(sender As Object, e As EventArgs) Handles chk_BillWiseDetails.CheckedChanged
        If chk_BillWiseDetails.Checked = True Then
            Grp_BillWise.Visible = True
            Try
                For s As Integer = 0 To cb_BillType.Items.Count - 1
                    Dim comparingcontent As String = ""
                    comparingcontent = LCase(cb_BillType.Items.Item(s).ToString)
                    If comparingcontent.Contains(LCase("BillType")) = True Then
                        cb_BillType.SelectedIndex = s
                        Exit For
                    End If
                Next

            Catch ex As Exception

            End Try

            Try
                ' The keyword "ref" is short, so any item containing those letters anywhere in its
                ' text qualifies. The first such item in list order is selected.
                For s As Integer = 0 To cb_RefName.Items.Count - 1
                    Dim comparingcontent As String = ""
                    comparingcontent = LCase(cb_RefName.Items.Item(s).ToString)
                    If comparingcontent.Contains(LCase("Ref")) = True Then
                        cb_RefName.SelectedIndex = s
                        Exit For
                    End If
                Next

            Catch ex As Exception

            End Try

            Try
                ' As with the CC columns, the joined and the spaced spelling are both checked per
                ' item, and the earliest item matching either one wins.
                For s As Integer = 0 To cb_BWDebit.Items.Count - 1
                    Dim comparingcontent As String = ""
                    comparingcontent = LCase(cb_BWDebit.Items.Item(s).ToString)
                    If comparingcontent.Contains(LCase("BillDebit")) = True Then
                        cb_BWDebit.SelectedIndex = s
                        Exit For
                    ElseIf comparingcontent.Contains(LCase("Bill Debit")) = True Then
                        cb_BWDebit.SelectedIndex = s
                        Exit For
                    End If
                Next

            Catch ex As Exception

            End Try

            Try
                For s As Integer = 0 To cb_BWCredit.Items.Count - 1
                    Dim comparingcontent As String = ""
                    comparingcontent = LCase(cb_BWCredit.Items.Item(s).ToString)
                    If comparingcontent.Contains(LCase("BillCredit")) = True Then
                        cb_BWCredit.SelectedIndex = s
                        Exit For
                    ElseIf comparingcontent.Contains(LCase("Bill Credit")) = True Then
                        cb_BWCredit.SelectedIndex = s
                        Exit For
                    End If
                Next

            Catch ex As Exception

            End Try

            Try
                ' Only the joined spelling "creditperiod" is searched for. An item written as
                ' "Credit Period" is not picked, and the current selection is kept.
                For s As Integer = 0 To cb_CreditPeriod.Items.Count - 1
                    Dim comparingcontent As String = ""
                    comparingcontent = LCase(cb_CreditPeriod.Items.Item(s).ToString)
                    If comparingcontent.Contains(LCase("CreditPeriod")) = True Then
                        cb_CreditPeriod.SelectedIndex = s
                        Exit For
                    End If
                Next

            Catch ex As Exception

            End Try

        Else
            Grp_BillWise.Visible = False

            ' As with the cost-centre group, only the combos that hold items are reset; an empty
            ' one is left as it is.
            If cb_BillType.Items.Count > 0 Then cb_BillType.SelectedIndex = 0
            If cb_RefName.Items.Count > 0 Then cb_RefName.SelectedIndex = 0
            If cb_BWDebit.Items.Count > 0 Then cb_BWDebit.SelectedIndex = 0
            If cb_BWCredit.Items.Count > 0 Then cb_BWCredit.SelectedIndex = 0
            If cb_CreditPeriod.Items.Count > 0 Then cb_CreditPeriod.SelectedIndex = 0

        End If
    End Sub

    ''' <summary>
    ''' Each KeyDown handler from here to the BW credit one closes its combo's drop-down list on any
    ''' key press, including arrow and letter keys. None of them changes the selection or marks the
    ''' key as handled.
    ''' </summary>
    Private Sub Cb_SelectDate_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_SelectDate.KeyDown
        cb_SelectDate.DroppedDown = False
    End Sub

    Private Sub Cb_VchNumber_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_VchNumber.KeyDown
        cb_VchNumber.DroppedDown = False
    End Sub

    Private Sub Cb_SplitVchTypeCol_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_SplitVchTypeCol.KeyDown
        cb_SplitVchTypeCol.DroppedDown = False
    End Sub

    Private Sub Cb_CrPartyName_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_CrPartyName.KeyDown
        cb_CrPartyName.DroppedDown = False
    End Sub

    Private Sub Cb_Amt1_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_Amt1.KeyDown
        cb_Amt1.DroppedDown = False
    End Sub

    Private Sub Cb_Amt2_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_Amt2.KeyDown
        cb_Amt2.DroppedDown = False
    End Sub

    Private Sub Cb_BankName_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_BankName.KeyDown
        cb_BankName.DroppedDown = False
    End Sub

    Private Sub Cb_Narration_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_Narration.KeyDown
        cb_Narration.DroppedDown = False
    End Sub

    Private Sub Cbo_LedgerWiseNarration_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_LedgerWiseNarration.KeyDown
        Cbo_LedgerWiseNarration.DroppedDown = False
    End Sub

    Private Sub Cb_TransType_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_TransType.KeyDown
        cb_TransType.DroppedDown = False
    End Sub

    Private Sub Cb_PartyName_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_PartyName.KeyDown
        cb_PartyName.DroppedDown = False
    End Sub

    Private Sub Cb_BuyerName_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_BuyerName.KeyDown
        cb_BuyerName.DroppedDown = False
    End Sub

    Private Sub Cb_ValueDate_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_ValueDate.KeyDown
        cb_ValueDate.DroppedDown = False
    End Sub

    Private Sub Cbo_InstrumentDate_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_InstrumentDate.KeyDown
        Cbo_InstrumentDate.DroppedDown = False
    End Sub

    Private Sub Cb_SalesRefNo_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_SalesRefNo.KeyDown
        cb_SalesRefNo.DroppedDown = False
    End Sub

    Private Sub Cb_EnteredBy_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_EnteredBy.KeyDown
        cb_EnteredBy.DroppedDown = False
    End Sub

    Private Sub Cb_InstNo_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_InstNo.KeyDown
        cb_InstNo.DroppedDown = False
    End Sub

    Private Sub Cb_BillDueDate_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_BillDueDate.KeyDown
        cb_BillDueDate.DroppedDown = False
    End Sub

    Private Sub Cb_GSTIN_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_GSTIN.KeyDown
        cb_GSTIN.DroppedDown = False
    End Sub

    Private Sub Cb_GSTRegType_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_GSTRegType.KeyDown
        cb_GSTRegType.DroppedDown = False
    End Sub

    Private Sub Cb_Pan_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_Pan.KeyDown
        cb_Pan.DroppedDown = False
    End Sub

    Private Sub Cb_VatTinNo_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_VatTinNo.KeyDown
        cb_VatTinNo.DroppedDown = False
    End Sub

    Private Sub Cb_CSTNo_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_CSTNo.KeyDown
        cb_CSTNo.DroppedDown = False
    End Sub

    Private Sub Cb_Address1_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_Address1.KeyDown
        cb_Address1.DroppedDown = False
    End Sub

    Private Sub Cb_StateName_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_StateName.KeyDown
        cb_StateName.DroppedDown = False
    End Sub

    Private Sub Cb_Country_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_Country.KeyDown
        cb_Country.DroppedDown = False
    End Sub

    Private Sub Cb_PlaceOfSupply_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_PlaceOfSupply.KeyDown
        cb_PlaceOfSupply.DroppedDown = False
    End Sub

    Private Sub Cb_Category_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_Category.KeyDown
        cb_Category.DroppedDown = False
    End Sub

    Private Sub Cb_CostCentre_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_CostCentre.KeyDown
        cb_CostCentre.DroppedDown = False
    End Sub

    Private Sub Cb_CCDebit_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_CCDebit.KeyDown
        cb_CCDebit.DroppedDown = False
    End Sub

    Private Sub Cb_CCCredit_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_CCCredit.KeyDown
        cb_CCCredit.DroppedDown = False
    End Sub

    Private Sub Cb_BillType_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_BillType.KeyDown
        cb_BillType.DroppedDown = False
    End Sub

    Private Sub Cb_RefName_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_RefName.KeyDown
        cb_RefName.DroppedDown = False
    End Sub

    Private Sub Cb_CreditPeriod_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_CreditPeriod.KeyDown
        cb_CreditPeriod.DroppedDown = False
    End Sub

    Private Sub Cb_BWDebit_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_BWDebit.KeyDown
        cb_BWDebit.DroppedDown = False
    End Sub

    Private Sub Cb_BWCredit_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_BWCredit.KeyDown
        cb_BWCredit.DroppedDown = False
    End Sub

    ''' <summary>
    ''' ShowDialog is modal, so this form waits until the tip window is closed.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim TipOftheDayFrm As New Frm_TCAAT_TipOftheDay
        TipOftheDayFrm.ShowDialog()
    End Sub


    ''' <summary>
    ''' CheckedChanged fires both when a radio button is checked and when it is unchecked. Acting
    ''' only on Checked = True means that, of this pair and the column-name handler below, only the
    ''' newly chosen button decides which date input is visible.
    ''' </summary>
    Private Sub RB_Date_CheckedChanged(sender As Object, e As EventArgs) Handles RB_Date.CheckedChanged
        Try
            If RB_Date.Checked = True Then
                DTP_Date_Column_Value.Visible = True
                cb_SelectDate.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Counterpart of RB_Date: choosing column-name mode hides the date picker and shows
    ''' cb_SelectDate, the combo that the configuration restore fills.
    ''' </summary>
    Private Sub RB_Date_ColumnName_CheckedChanged(sender As Object, e As EventArgs) Handles RB_Date_ColumnName.CheckedChanged
        Try
            If RB_Date_ColumnName.Checked = True Then
                DTP_Date_Column_Value.Visible = False
                cb_SelectDate.Visible = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' While this box is checked, cb_CCDebit cannot be changed by the user, but it keeps its
    ''' current selection. Unchecking it, either directly or through the cost-centre uncheck path
    ''' above, enables the combo again.
    ''' </summary>
    Private Sub Chk_Dr_Amt_as_CC_DR_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Dr_Amt_as_CC_DR.CheckedChanged
        Try
            If Chk_Dr_Amt_as_CC_DR.Checked = True Then
                cb_CCDebit.Enabled = False
            ElseIf Chk_Dr_Amt_as_CC_DR.Checked = False Then
                cb_CCDebit.Enabled = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each time RB_Multiple becomes checked, a new modal bank-statement selection form opens and
    ''' this form waits for it to close. Unchecking opens nothing, and checking it again opens a
    ''' fresh instance.
    ''' </summary>
    Private Sub RB_Multiple_CheckedChanged(sender As Object, e As EventArgs) Handles RB_Multiple.CheckedChanged
        If RB_Multiple.Checked = True Then
            Dim MultiBankStatementsFrm As New Frm_SelectMultipleBankstatements
            MultiBankStatementsFrm.ShowDialog()
        End If
    End Sub

End Class
