''' <summary>
''' This dialog offers the display fields for one report, chosen by the key in
''' GlobalVariable1.TCAAT_DisplayFlds. On OK it turns each checked label into an entry of the shared
''' list tied to that key. The key must be set before the form loads. It must also match the strings
''' compared here character for character, including "CC_CostCategoty" and
''' "Inventory_StackItemList". Load and Btn_OK_Click branch on the same keys, so a key added to one
''' needs a matching branch in the other, with identical label texts on both sides.
''' </summary>
Public Class Frm_DisplayFields_TCAAT
    ''' <summary>
    ''' Fills Chk_DisplayFlds with the labels for the key in GlobalVariable1.TCAAT_DisplayFlds.
    ''' These label texts are also the match strings in Btn_OK_Click. A label renamed here but not
    ''' there can still be checked, but it adds nothing. A key that matches no branch, Nothing
    ''' included, leaves the list empty, and OK then adds nothing. The empty Catch swallows any
    ''' exception, so a failure part way through leaves the items added so far and shows no message.
    ''' </summary>
    Private Sub Frm_DisplayFields_TCAAT_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Only one branch of the If/ElseIf chain below can run per load, because the key is a
        ' single string compared for equality. The list is therefore never a mix of two label
        ' sets. If a new key reuses a label that another set already has, nothing clashes here.
        ' What that label produces is decided only by the matching branch in Btn_OK_Click for the
        ' same key.
        Try
            ' Clearing first means the list holds only the labels for the current key, in the
            ' order added below. That order is also the column order Btn_OK_Click produces,
            ' because CheckedItems follows index order.
            Chk_DisplayFlds.Items.Clear()
            ' Both report keys share this branch and the matching branch in Btn_OK_Click, so both
            ' write to TCAAT_DisplayFldList rather than to separate lists. Worked example: with
            ' the key set to Accounting_RevenueLedgers and only Cess checked, OK appends "$_Cess
            ' As [Cess]" to TCAAT_DisplayFldList, exactly as it would for Accounting_ListofLedger.
            ' Giving the two keys separate lists would take a change in both methods.
            If GlobalVariable1.TCAAT_DisplayFlds = "Accounting_ListofLedger" Or GlobalVariable1.TCAAT_DisplayFlds = "Accounting_RevenueLedgers" Then
                ' Accounting_ListofLedger and Accounting_RevenueLedgers both show these 28 labels
                ' in this order. The order is the column order on OK.
                Chk_DisplayFlds.Items.Add("Name")
                ' Parent sits at index 1, right after Name at index 0. CheckedItems walks by
                ' index, so if Parent is checked first and Name second, the Name entry still comes
                ' before the Parent entry in TCAAT_DisplayFldList.
                Chk_DisplayFlds.Items.Add("Parent")
                ' On OK, PrimaryGroup maps to $_PrimaryGroup, with the underscore form, while Name
                ' and Parent map to plain $Name and $Parent. The same PrimaryGroup to
                ' $_PrimaryGroup pairing recurs in the group, group configuration, expense and GST
                ' sets. Renaming that field therefore means editing several branches.
                Chk_DisplayFlds.Items.Add("PrimaryGroup")
                ' In this set OpeningBalance maps to plain $OpeningBalance, while ClosingBalance
                ' on the next line maps to $_ClosingBalance. The two balance labels sit side by
                ' side but read fields with different prefixes. A rename of either field belongs
                ' in its own ElseIf only.
                Chk_DisplayFlds.Items.Add("OpeningBalance")
                Chk_DisplayFlds.Items.Add("ClosingBalance")
                ' OnAccountValue and the two cash-flow labels after it map to $_ fields of the
                ' same text on OK. For these three, the header and the field text after the prefix
                ' are identical.
                Chk_DisplayFlds.Items.Add("OnAccountValue")
                Chk_DisplayFlds.Items.Add("CashInFlow")
                Chk_DisplayFlds.Items.Add("CashOutFlow")
                ' The four period labels keep the order this year, previous year, this quarter,
                ' previous quarter, and that order carries over to the columns. The same four
                ' labels, in the same order, appear in the group, godown, stock item and balances
                ' sets. Each of those sets maps them through its own ElseIf.
                Chk_DisplayFlds.Items.Add("ThisYearBalance")
                Chk_DisplayFlds.Items.Add("PreviousYearBalance")
                Chk_DisplayFlds.Items.Add("ThisQuarterBalance")
                Chk_DisplayFlds.Items.Add("PreviousQuarterBalance")
                ' AlteredOn and AlteredBy come before CreditLimit and the Created pair. If all
                ' four are checked, the Altered columns therefore come before the Created ones.
                ' Moving an Add here changes that column order without any change in Btn_OK_Click.
                Chk_DisplayFlds.Items.Add("AlteredOn")
                Chk_DisplayFlds.Items.Add("AlteredBy")
                ' CreditLimit is offered by no other key in this form. Its ElseIf on OK writes
                ' "$CreditLimit As [CreditLimit]" to TCAAT_DisplayFldList.
                Chk_DisplayFlds.Items.Add("CreditLimit")
                Chk_DisplayFlds.Items.Add("CreatedOn")
                Chk_DisplayFlds.Items.Add("CreatedBy")
                ' Alias is index 17 here, not the last item, because the GST and HSN labels follow
                ' it. With Alias and GSTType both checked, the Alias entry is appended before the
                ' GSTType entry. In most other sets Alias is added last, so there it ends up as
                ' the final column.
                Chk_DisplayFlds.Items.Add("Alias")
                ' The four GST labels starting here map to plain $ fields of the same text, while
                ' HSNDescription and HSNCode map to $_ fields. The same four GST labels reappear
                ' in the GST-related ledger set. There OK maps them to the same four field texts
                ' but appends them to TCAAT_DisplayFldList5.
                Chk_DisplayFlds.Items.Add("GSTApplicable")
                Chk_DisplayFlds.Items.Add("GSTRegistrationType")
                Chk_DisplayFlds.Items.Add("GSTType")
                Chk_DisplayFlds.Items.Add("PartyGSTIN")
                ' HSNDescription is added before HSNCode, so when both are checked the description
                ' column comes before the code column.
                Chk_DisplayFlds.Items.Add("HSNDescription")
                Chk_DisplayFlds.Items.Add("HSNCode")
                Chk_DisplayFlds.Items.Add("IGST")
                Chk_DisplayFlds.Items.Add("CGST")
                Chk_DisplayFlds.Items.Add("SGST")
                Chk_DisplayFlds.Items.Add("Cess")

            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Accounting_LedgerGrp" Then
                ' These 24 labels belong to Accounting_LedgerGrp, and the TCAAT_DisplayFldList1
                ' branch of Btn_OK_Click matches them. GrandParent and the six debit and credit
                ' labels appear only in this set.
                Chk_DisplayFlds.Items.Add("Name")
                ' This set shares Name, Parent and PrimaryGroup with the ledger set and maps them
                ' the same way. Its entries, however, go to TCAAT_DisplayFldList1, so checking
                ' Name under this key leaves TCAAT_DisplayFldList untouched.
                Chk_DisplayFlds.Items.Add("Parent")
                Chk_DisplayFlds.Items.Add("PrimaryGroup")
                ' GrandParent sits between PrimaryGroup and the balances, and OK maps it to
                ' $_GrandParent.
                Chk_DisplayFlds.Items.Add("GrandParent")
                Chk_DisplayFlds.Items.Add("OpeningBalance")
                Chk_DisplayFlds.Items.Add("ClosingBalance")
                ' The debit labels are added as a block of three, then the credit labels as a
                ' block of three. With DebitTotals and CreditTotals both checked, the DebitTotals
                ' entry comes first, because DebitTotals is index 7 and CreditTotals is index 10.
                Chk_DisplayFlds.Items.Add("DebitOpeningBalance")
                Chk_DisplayFlds.Items.Add("DebitTotals")
                Chk_DisplayFlds.Items.Add("DebitClosingBalance")
                Chk_DisplayFlds.Items.Add("CreditOpeningBalance")
                Chk_DisplayFlds.Items.Add("CreditTotals")
                Chk_DisplayFlds.Items.Add("CreditClosingBalance")
                ' OverdueBills maps to $_OverdueBills, and no other key offers this label.
                Chk_DisplayFlds.Items.Add("OverdueBills")
                Chk_DisplayFlds.Items.Add("CashInFlow")
                Chk_DisplayFlds.Items.Add("CashOutFlow")
                Chk_DisplayFlds.Items.Add("ThisYearBalance")
                Chk_DisplayFlds.Items.Add("PreviousYearBalance")
                Chk_DisplayFlds.Items.Add("ThisQuarterBalance")
                Chk_DisplayFlds.Items.Add("PreviousQuarterBalance")
                ' Here the Created pair comes before the Altered pair, the reverse of the ledger
                ' set. The column order of these four therefore differs between the two reports.
                Chk_DisplayFlds.Items.Add("CreatedOn")
                Chk_DisplayFlds.Items.Add("CreatedBy")
                Chk_DisplayFlds.Items.Add("AlteredOn")
                Chk_DisplayFlds.Items.Add("AlteredBy")
                ' Alias is the 24th and last label, at index 23. When it is checked, it is
                ' therefore the final entry appended to TCAAT_DisplayFldList1.
                Chk_DisplayFlds.Items.Add("Alias")
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Accounting_VoucherType" Then
                ' These labels belong to Accounting_VoucherType, and the TCAAT_DisplayFldList2
                ' branch matches them.
                Chk_DisplayFlds.Items.Add("Name")
                ' Only Name, Parent and Alias are shared with the ledger sets. The other twelve
                ' labels exist only for this key. The unspaced AffectsStock label here differs in
                ' text from the spaced Affects Stock used by the cost-centre sets.
                Chk_DisplayFlds.Items.Add("Parent")
                Chk_DisplayFlds.Items.Add("MailingName")
                Chk_DisplayFlds.Items.Add("NumberingMethod")
                Chk_DisplayFlds.Items.Add("PreventDuplicates")
                Chk_DisplayFlds.Items.Add("LastNumber")
                Chk_DisplayFlds.Items.Add("AffectsStock")
                Chk_DisplayFlds.Items.Add("AsMfgJournal")
                Chk_DisplayFlds.Items.Add("IsTaxInvoice")
                ' UseForExciseTraderInvoice is added before UseForExcise. OK compares whole
                ' strings for equality, so the longer label never falls into the UseForExcise
                ' branch, even though one text begins with the other.
                Chk_DisplayFlds.Items.Add("UseForExciseTraderInvoice")
                Chk_DisplayFlds.Items.Add("UseForExcise")
                Chk_DisplayFlds.Items.Add("BeginningNumber")
                ' TotalVouchers and CancelledVouchers map to $_TotalVouchers and
                ' $_CancelledVouchers. They are the only labels in this set whose fields use the
                ' underscore form.
                Chk_DisplayFlds.Items.Add("TotalVouchers")
                Chk_DisplayFlds.Items.Add("CancelledVouchers")
                Chk_DisplayFlds.Items.Add("Alias")
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Accounting_GrpConfig" Then
                ' These labels belong to Accounting_GrpConfig, and the TCAAT_DisplayFldList3
                ' branch matches them.
                Chk_DisplayFlds.Items.Add("Name")
                ' Entries for this key go to TCAAT_DisplayFldList3. Name, Parent and PrimaryGroup
                ' map exactly as they do in the ledger sets.
                Chk_DisplayFlds.Items.Add("Parent")
                Chk_DisplayFlds.Items.Add("PrimaryGroup")
                ' IsBillWiseOn and IsCostCentresOn appear here and again in the expense ledger
                ' set. Both branches map them to plain $IsBillWiseOn and $IsCostCentresOn.
                Chk_DisplayFlds.Items.Add("IsBillWiseOn")
                Chk_DisplayFlds.Items.Add("IsCostCentresOn")
                Chk_DisplayFlds.Items.Add("IsSubLedger")
                Chk_DisplayFlds.Items.Add("IsRevenue")
                Chk_DisplayFlds.Items.Add("AffectsGrossProfit")
                Chk_DisplayFlds.Items.Add("IsDeemedPositive")
                Chk_DisplayFlds.Items.Add("TrackNegativeBalances")
                Chk_DisplayFlds.Items.Add("IsReserved")
                ' HasBillwise has a lower-case w, unlike IsBillWiseOn. The label, the match text
                ' in OK and the header all use that spelling, and the field read is $_HasBillwise.
                Chk_DisplayFlds.Items.Add("HasBillwise")
                Chk_DisplayFlds.Items.Add("HasCostCentres")
                Chk_DisplayFlds.Items.Add("Alias")
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Accounting_ExpenseLedger" Then
                ' This set uses LedgerName and ParentGroup instead of Name and Parent. OK matches
                ' these exact texts in the TCAAT_DisplayFldList4 branch.
                Chk_DisplayFlds.Items.Add("LedgerName")
                ' ParentGroup is index 1 and maps to $Parent on OK. The GST-related set uses plain
                ' Parent for the same field, so the two reports show different headers for one
                ' source field.
                Chk_DisplayFlds.Items.Add("ParentGroup")
                Chk_DisplayFlds.Items.Add("PrimaryGroup")
                Chk_DisplayFlds.Items.Add("OpeningBalance")
                Chk_DisplayFlds.Items.Add("ClosingBalance")
                Chk_DisplayFlds.Items.Add("ThisYearBalance")
                ' This set uses the short labels PrevYearBalance and PrevQuarterBalance, and OK
                ' matches those short texts and writes them as headers. A label copied from the
                ' ledger set as PreviousYearBalance would match no ElseIf in the
                ' TCAAT_DisplayFldList4 branch and would add nothing.
                Chk_DisplayFlds.Items.Add("PrevYearBalance")
                Chk_DisplayFlds.Items.Add("ThisQuarterBalance")
                Chk_DisplayFlds.Items.Add("PrevQuarterBalance")
                Chk_DisplayFlds.Items.Add("AlteredOn")
                Chk_DisplayFlds.Items.Add("IsBillWiseOn")
                Chk_DisplayFlds.Items.Add("IsCostCentresOn")
                ' IsTDSExpense is offered only in this set. It maps to $IsTDSExpense on OK.
                Chk_DisplayFlds.Items.Add("IsTDSExpense")
                Chk_DisplayFlds.Items.Add("Alias")
                '' GST Related Ledgers Form Items Added 
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Accounting_GSTRelatedLedger" Then
                ' These labels belong to Accounting_GSTRelatedLedger, and the
                ' TCAAT_DisplayFldList5 branch matches them. LedgerName is used here, but Parent
                ' keeps its short form.
                Chk_DisplayFlds.Items.Add("LedgerName")
                Chk_DisplayFlds.Items.Add("Parent")
                Chk_DisplayFlds.Items.Add("PrimaryGroup")
                Chk_DisplayFlds.Items.Add("Address")
                Chk_DisplayFlds.Items.Add("State")
                Chk_DisplayFlds.Items.Add("Country")
                Chk_DisplayFlds.Items.Add("GSTApplicable")
                Chk_DisplayFlds.Items.Add("GSTRegistrationType")
                Chk_DisplayFlds.Items.Add("GSTType")
                Chk_DisplayFlds.Items.Add("PartyGSTIN")
                ' The four labels from GSTDutyHead to GSTAppropriateTo are offered only in this
                ' set. Each maps to a plain $ field of the same text in TCAAT_DisplayFldList5.
                Chk_DisplayFlds.Items.Add("GSTDutyHead")
                Chk_DisplayFlds.Items.Add("GSTTypeofSupply")
                Chk_DisplayFlds.Items.Add("GSTNatureofSupply")
                Chk_DisplayFlds.Items.Add("GSTAppropriateTo")
                ' OpeningBalance and ClosingBalance follow the ledger-set pairing here, plain
                ' $OpeningBalance and $_ClosingBalance. They come after the GST labels, so the
                ' balance columns sit near the end, just before Alias.
                Chk_DisplayFlds.Items.Add("OpeningBalance")
                Chk_DisplayFlds.Items.Add("ClosingBalance")
                Chk_DisplayFlds.Items.Add("Alias")
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Inventory_Godowns" Then
                ' These labels belong to Inventory_Godowns, and the TCAAT_DisplayFldList6 branch
                ' matches them.
                Chk_DisplayFlds.Items.Add("Name")
                ' Address here maps to plain $Address, while the GST-related set maps its Address
                ' label to $MailingName. The header text is the same, but the source differs by
                ' key.
                Chk_DisplayFlds.Items.Add("Address")
                Chk_DisplayFlds.Items.Add("ExciseRegistrationType")
                Chk_DisplayFlds.Items.Add("ExciseManufacturerTypes")
                ' TaxUnitName is offered only in this set. It maps to $TaxUnitName.
                Chk_DisplayFlds.Items.Add("TaxUnitName")
                Chk_DisplayFlds.Items.Add("OpeningBalance")
                Chk_DisplayFlds.Items.Add("ClosingBalance")
                ' CreditTotals is added before DebitTotals here, the reverse of the debit-first
                ' order in the group set. When both are checked, the credit column comes first.
                Chk_DisplayFlds.Items.Add("CreditTotals")
                Chk_DisplayFlds.Items.Add("DebitTotals")
                ' The four value labels are added in the order opening, closing, inward, outward.
                ' The stock item and balances sets instead put ClosingValue after the outward
                ' value. Column order follows these Adds, so the value columns come out in a
                ' different order per key.
                Chk_DisplayFlds.Items.Add("OpeningValue")
                Chk_DisplayFlds.Items.Add("ClosingValue")
                Chk_DisplayFlds.Items.Add("InwardValue")
                Chk_DisplayFlds.Items.Add("OutwardValue")
                Chk_DisplayFlds.Items.Add("ThisYearBalance")
                Chk_DisplayFlds.Items.Add("PreviousYearBalance")
                Chk_DisplayFlds.Items.Add("ThisQuarterBalance")
                Chk_DisplayFlds.Items.Add("PreviousQuarterBalance")
                Chk_DisplayFlds.Items.Add("Alias")
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Inventory_StackItemList" Then
                ' These labels belong to Inventory_StackItemList, and the TCAAT_DisplayFldList7
                ' branch matches them. The key spelling must match the caller's.
                Chk_DisplayFlds.Items.Add("Name")
                ' Entries for this key go to TCAAT_DisplayFldList7. Category maps to plain
                ' $Category, as it does in the item configuration and employee sets.
                Chk_DisplayFlds.Items.Add("Parent")
                Chk_DisplayFlds.Items.Add("Category")
                ' BaseUnits maps to plain $BaseUnits in this set. The item configuration set shows
                ' the label BasicUnits for the same $BaseUnits field.
                Chk_DisplayFlds.Items.Add("BaseUnits")
                ' In this set OpeningBalance and OpeningValue map to plain $ fields.
                ' ClosingBalance and the inward, outward and closing values map to $_ fields. Each
                ' pairing is fixed in its own ElseIf, so the prefix cannot be inferred from the
                ' label.
                Chk_DisplayFlds.Items.Add("OpeningBalance")
                Chk_DisplayFlds.Items.Add("BasicValue")
                Chk_DisplayFlds.Items.Add("BasicQuantity")
                Chk_DisplayFlds.Items.Add("ReorderBase")
                Chk_DisplayFlds.Items.Add("MinOrderBase")
                ' OpeningRate maps to plain $OpeningRate, while ClosingRate later in the list maps
                ' to $_ClosingRate.
                Chk_DisplayFlds.Items.Add("OpeningRate")
                ' InwardQuantity and OutwardQuantity map to $_InwardQuantity and $_OutwardQuantity
                ' on OK, keeping the label text after the prefix.
                Chk_DisplayFlds.Items.Add("InwardQuantity")
                Chk_DisplayFlds.Items.Add("OutwardQuantity")
                Chk_DisplayFlds.Items.Add("ClosingBalance")
                Chk_DisplayFlds.Items.Add("OpeningValue")
                Chk_DisplayFlds.Items.Add("InwardValue")
                Chk_DisplayFlds.Items.Add("OutwardValue")
                Chk_DisplayFlds.Items.Add("ClosingValue")
                Chk_DisplayFlds.Items.Add("ClosingRate")
                ' The sale block is added at indices 18 to 21 and the purchase block at indices 22
                ' to 26. Any checked sale columns therefore always come before any checked
                ' purchase columns. Consumption and the period labels follow at indices 27 to 31.
                Chk_DisplayFlds.Items.Add("LastSaleDate")
                Chk_DisplayFlds.Items.Add("LastSaleParty")
                Chk_DisplayFlds.Items.Add("LastSalePrice")
                Chk_DisplayFlds.Items.Add("LastSaleQuantity")
                Chk_DisplayFlds.Items.Add("LastPurchaseDate")
                Chk_DisplayFlds.Items.Add("LastPurchaseParty")
                Chk_DisplayFlds.Items.Add("LastPurchasePrice")
                ' This label is spelled "LastPruchaseCost", and Btn_OK_Click matches that exact
                ' text. Change both places together.
                Chk_DisplayFlds.Items.Add("LastPruchaseCost")
                Chk_DisplayFlds.Items.Add("LastPurchaseQuantity")
                ' Consumption maps to $_Consumption here and in the balances set.
                Chk_DisplayFlds.Items.Add("Consumption")
                Chk_DisplayFlds.Items.Add("ThisYearBalance")
                Chk_DisplayFlds.Items.Add("PreviousYearBalance")
                Chk_DisplayFlds.Items.Add("ThisQuarterBalance")
                Chk_DisplayFlds.Items.Add("PreviousQuarterBalance")
                Chk_DisplayFlds.Items.Add("Alias")
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Inventory_ItemConfig" Then
                ' These labels belong to Inventory_ItemConfig, and the TCAAT_DisplayFldList8
                ' branch matches them.
                Chk_DisplayFlds.Items.Add("Name")
                ' PriceLevel is index 1, ahead of Parent at index 2, so when both are checked the
                ' PriceLevel entry is appended before Parent. In most other sets Parent comes
                ' straight after Name.
                Chk_DisplayFlds.Items.Add("PriceLevel")
                Chk_DisplayFlds.Items.Add("Parent")
                Chk_DisplayFlds.Items.Add("Category")
                ' CostingMethod and ValuationMethod map to plain $ fields of the same text in
                ' TCAAT_DisplayFldList8.
                Chk_DisplayFlds.Items.Add("CostingMethod")
                Chk_DisplayFlds.Items.Add("ValuationMethod")
                Chk_DisplayFlds.Items.Add("BasicUnits")
                Chk_DisplayFlds.Items.Add("AdditionalUnits")
                Chk_DisplayFlds.Items.Add("ExciseItemClassification")
                ' The reorder and minimum-order labels come in pairs, each ReOrder label directly
                ' before its MinOrder partner: period, then as-higher, then period length. The
                ' checked pairs keep that order in the list.
                Chk_DisplayFlds.Items.Add("ReOrderPeriod")
                Chk_DisplayFlds.Items.Add("MinOrderPeriod")
                Chk_DisplayFlds.Items.Add("ReOrderAsHigher")
                ' The lower-case "as" in this label is part of the match text used in
                ' Btn_OK_Click.
                Chk_DisplayFlds.Items.Add("MinOrderasHigher")
                Chk_DisplayFlds.Items.Add("ReOrderPeriodLength")
                Chk_DisplayFlds.Items.Add("MinOrderPeriodLength")
                Chk_DisplayFlds.Items.Add("MinOrderRoundLimit")
                Chk_DisplayFlds.Items.Add("Alias")
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Inventory_Balances" Then
                ' These labels belong to Inventory_Balances, and the TCAAT_DisplayFldList9 branch
                ' matches them.
                Chk_DisplayFlds.Items.Add("Name")
                ' Entries for this key go to TCAAT_DisplayFldList9. OpeningBalance here maps to
                ' $_OpeningBalance, while the stock item set maps the same label to plain
                ' $OpeningBalance.
                Chk_DisplayFlds.Items.Add("Parent")
                Chk_DisplayFlds.Items.Add("BaseUnits")
                Chk_DisplayFlds.Items.Add("OpeningBalance")
                Chk_DisplayFlds.Items.Add("Inward")
                Chk_DisplayFlds.Items.Add("ClosingBalance")
                Chk_DisplayFlds.Items.Add("OpeningValue")
                Chk_DisplayFlds.Items.Add("InwardValue")
                Chk_DisplayFlds.Items.Add("OutwardValue")
                ' Consumption is added between OutwardValue and ClosingValue, so its column sits
                ' between those two value columns when all three are checked.
                Chk_DisplayFlds.Items.Add("Consumption")
                Chk_DisplayFlds.Items.Add("ClosingValue")
                Chk_DisplayFlds.Items.Add("ThisYearBalance")
                Chk_DisplayFlds.Items.Add("PreviousYearBalance")
                Chk_DisplayFlds.Items.Add("ThisQuarterBalance")
                Chk_DisplayFlds.Items.Add("PreviousQuarterBalance")
                Chk_DisplayFlds.Items.Add("Alias")
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Inventory_CategoryAnalysis" Then
                ' From this key on, most sets use labels with spaces, and these exact texts become
                ' the column headers on OK.
                Chk_DisplayFlds.Items.Add("Name")
                ' Entries for this key go to TCAAT_DisplayFldList10. Name and Parent keep their
                ' unspaced texts and map to $Name and $Parent.
                Chk_DisplayFlds.Items.Add("Parent")
                ' As Original maps to $AsOriginal. The TDS rates set offers the same label text
                ' and maps it to the same field, but it appends to TCAAT_DisplayFldList17.
                Chk_DisplayFlds.Items.Add("As Original")
                ' Type is offered only in this set. It maps to plain $Type.
                Chk_DisplayFlds.Items.Add("Type")
                Chk_DisplayFlds.Items.Add("OB Nos.")
                Chk_DisplayFlds.Items.Add("Inward Total Nos.")
                Chk_DisplayFlds.Items.Add("Outward Total Nos.")
                Chk_DisplayFlds.Items.Add("Closing Balance Nos.")
                ' The value and period labels here are spaced forms of the inventory labels, such
                ' as Opening Value for OpeningValue, yet they read the same $_OpeningValue and
                ' $_PrevYearBalance style fields. OK matches the spaced text, so an unspaced label
                ' copied from another set would add nothing here.
                Chk_DisplayFlds.Items.Add("Opening Value")
                Chk_DisplayFlds.Items.Add("Inward Value")
                Chk_DisplayFlds.Items.Add("Outward Value")
                Chk_DisplayFlds.Items.Add("Closing Value")
                Chk_DisplayFlds.Items.Add("This Year Balance")
                Chk_DisplayFlds.Items.Add("Previous Year Balance")
                Chk_DisplayFlds.Items.Add("This Quarter Balance")
                Chk_DisplayFlds.Items.Add("Previous Quarter Balance")
                Chk_DisplayFlds.Items.Add("Alias")
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Inventory_GrpSummary" Then
                ' The four labels for Inventory_GrpSummary. OK writes them as bare names, not
                ' expressions.
                Chk_DisplayFlds.Items.Add("AccName")
                Chk_DisplayFlds.Items.Add("Quantity")
                Chk_DisplayFlds.Items.Add("Rate")
                Chk_DisplayFlds.Items.Add("Value")
                ' Disabling the list stops single fields from being toggled for this key. The
                ' selection then rests on the Select All box set on the next line.
                Chk_DisplayFlds.Enabled = False
                ' This line has to stay after the four Adds above. Setting Checked raises
                ' Chk_SelectAll_CheckedChanged, which passes Chk_DisplayFlds to
                ' GlobalVariable1.SelectAll, so the list must already hold its items when that
                ' handler runs. CheckedChanged fires only when the state actually changes. If the
                ' box were already checked, this assignment would raise nothing. The list itself
                ' is disabled on the line above, so the Select All box is the only control left
                ' that can change which of these four fields are checked.
                Chk_SelectAll.Checked = True
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "CC_BreakUp" Then
                ' These labels belong to CC_BreakUp, and the TCAAT_DisplayFldList12 branch matches
                ' them.
                Chk_DisplayFlds.Items.Add("Name")
                ' Entries for this key go to TCAAT_DisplayFldList12. Name and Parent stay
                ' unspaced, and the spaced labels start with Cost Category.
                Chk_DisplayFlds.Items.Add("Parent")
                Chk_DisplayFlds.Items.Add("Cost Category")
                Chk_DisplayFlds.Items.Add("Employee Name")
                ' Identity Number maps to $IdentityNumber and Is Employee Group to
                ' $IsEmployeeGroup, each the label with its spaces removed.
                Chk_DisplayFlds.Items.Add("Identity Number")
                ' Affects Stock maps to $AffectsStock here and in both other cost-centre sets. The
                ' voucher-type set reaches the same field through the unspaced label AffectsStock.
                Chk_DisplayFlds.Items.Add("Affects Stock")
                Chk_DisplayFlds.Items.Add("Impacts Payroll")
                Chk_DisplayFlds.Items.Add("Impacts JobCosting")
                Chk_DisplayFlds.Items.Add("Is Employee Group")
                Chk_DisplayFlds.Items.Add("Altered By")
                Chk_DisplayFlds.Items.Add("Alias")
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "CC_LedgerCostBreakUp" Then
                ' These labels belong to CC_LedgerCostBreakUp, and the TCAAT_DisplayFldList13
                ' branch matches them. ForPayroll and Audited stay unspaced, unlike the labels
                ' around them.
                Chk_DisplayFlds.Items.Add("Name")
                Chk_DisplayFlds.Items.Add("Parent")
                ' Primary Group maps to $_PrimaryGroup, the same field as the unspaced
                ' PrimaryGroup label in the ledger sets.
                Chk_DisplayFlds.Items.Add("Primary Group")
                ' This set labels the creation column Created Date, while Comp_ProfTax and
                ' Payroll_Salary label it Created On. OK matches each text only in its own branch,
                ' so the labels cannot be swapped between keys.
                Chk_DisplayFlds.Items.Add("Created Date")
                Chk_DisplayFlds.Items.Add("Created By")
                Chk_DisplayFlds.Items.Add("Altered On")
                Chk_DisplayFlds.Items.Add("Altered By")
                Chk_DisplayFlds.Items.Add("Pay Type")
                ' Pay StatType is matched as written, with no space inside StatType. Comp_ProfTax
                ' offers Pay Stat Type for the same $PayStatType field. The two texts are not
                ' interchangeable between keys.
                Chk_DisplayFlds.Items.Add("Pay StatType")
                ' Is CostCentres On maps to $IsCostCentresOn. Payroll_Salary reaches the same
                ' field through the label Is Cost Center On.
                Chk_DisplayFlds.Items.Add("Is CostCentres On")
                Chk_DisplayFlds.Items.Add("Is Cost Tracking On")
                Chk_DisplayFlds.Items.Add("Affects Stock")
                Chk_DisplayFlds.Items.Add("ForPayroll")
                Chk_DisplayFlds.Items.Add("Audited")
                ' Opening Balance maps to plain $OpeningBalance in this set, while Closing Balance
                ' maps to $_ClosingBalance.
                Chk_DisplayFlds.Items.Add("Opening Balance")
                Chk_DisplayFlds.Items.Add("Closing Balance")
                Chk_DisplayFlds.Items.Add("Cash InFlow")
                Chk_DisplayFlds.Items.Add("Cash OutFlow")
                ' Performance is offered only in this set. It maps to $_Performance.
                Chk_DisplayFlds.Items.Add("Performance")
                Chk_DisplayFlds.Items.Add("This Year Balance")
                ' The previous-period labels use the short Prev forms here. The category analysis,
                ' professional tax and salary sets use Previous Year Balance instead, and OK
                ' matches each text only for its own key.
                Chk_DisplayFlds.Items.Add("Prev Year Balance")
                Chk_DisplayFlds.Items.Add("This Quarter Balance")
                Chk_DisplayFlds.Items.Add("Prev Quarter Balance")
                Chk_DisplayFlds.Items.Add("Alias")
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "CC_CostCategoty" Then
                ' These labels belong to CC_CostCategoty, and the TCAAT_DisplayFldList14 branch
                ' matches them.
                Chk_DisplayFlds.Items.Add("Name")
                Chk_DisplayFlds.Items.Add("Affects Stock")
                Chk_DisplayFlds.Items.Add("Allocated to Revenue")
                Chk_DisplayFlds.Items.Add("Allocated to NonRevenue")
                Chk_DisplayFlds.Items.Add("Altered By")
                ' Both balances map to $_ fields here, $_OpeningBalance and $_ClosingBalance. In
                ' the ledger-cost set, Opening Balance reads plain $OpeningBalance instead.
                Chk_DisplayFlds.Items.Add("Opening Balance")
                Chk_DisplayFlds.Items.Add("Closing Balance")
                ' Credit Totals is added before Debit Totals. They map to $_CreditTotals and
                ' $_DebitTotals, and the credit column comes first when both are checked.
                Chk_DisplayFlds.Items.Add("Credit Totals")
                Chk_DisplayFlds.Items.Add("Debit Totals")
                Chk_DisplayFlds.Items.Add("Alias")
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "CC_CategorySummary" Then
                ' The seven labels for CC_CategorySummary. OK writes them as bare names, like the
                ' group summary.
                Chk_DisplayFlds.Items.Add("AccName")
                Chk_DisplayFlds.Items.Add("OpBalDr")
                Chk_DisplayFlds.Items.Add("OpBalCr")
                Chk_DisplayFlds.Items.Add("Tr_Debit")
                Chk_DisplayFlds.Items.Add("Tr_Credit")
                Chk_DisplayFlds.Items.Add("ClBalDr")
                Chk_DisplayFlds.Items.Add("ClBalCr")
                ' As for the group summary, the list is disabled, so which fields are checked
                ' depends only on the Select All box.
                Chk_DisplayFlds.Enabled = False
                ' The same order rule applies here as for the group summary. The seven items are
                ' added first, then the list is disabled, and only then is Checked set. Its
                ' CheckedChanged event then hands the filled list to GlobalVariable1.SelectAll.
                ' Only the list is disabled, not the box, so unchecking Select All afterwards
                ' still reaches GlobalVariable1.UnSelectAll.
                Chk_SelectAll.Checked = True

            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Comp_ITClassification" Then
                ' These labels belong to Comp_ITClassification, and the TCAAT_DisplayFldList16
                ' branch matches them.
                Chk_DisplayFlds.Items.Add("Name")
                ' Category maps to $Category, and Tax Type maps to $TaxType. The professional tax
                ' and salary sets use that same field text for their own Tax Type labels.
                Chk_DisplayFlds.Items.Add("Category")
                Chk_DisplayFlds.Items.Add("Tax Type")
                Chk_DisplayFlds.Items.Add("Section")
                Chk_DisplayFlds.Items.Add("Exemption Section")
                Chk_DisplayFlds.Items.Add("Deduction Section")
                Chk_DisplayFlds.Items.Add("IS IT Exempted")
                ' The label text is "Alias Alias", and OK matches that full string before writing
                ' the [Alias] column.
                Chk_DisplayFlds.Items.Add("Alias Alias")
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Comp_TDSRates" Then
                ' These labels belong to Comp_TDSRates, and the TCAAT_DisplayFldList17 branch
                ' matches them.
                Chk_DisplayFlds.Items.Add("TDS Rate Challan Code")
                Chk_DisplayFlds.Items.Add("TDS Rate Section")
                Chk_DisplayFlds.Items.Add("Payment Type")
                Chk_DisplayFlds.Items.Add("Section Name")
                Chk_DisplayFlds.Items.Add("As Original")
                Chk_DisplayFlds.Items.Add("Is Active")
                ' Marked for Deletion maps to $MarkforDeletion, with the word "for" in lower case
                ' inside the field name.
                Chk_DisplayFlds.Items.Add("Marked for Deletion")
                Chk_DisplayFlds.Items.Add("Is For TCS")
                Chk_DisplayFlds.Items.Add("Alter Id")
                ' Single Bill Limit is offered only in this set. It maps to $SingleBillLimit.
                Chk_DisplayFlds.Items.Add("Single Bill Limit")
                Chk_DisplayFlds.Items.Add("Alias")
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Comp_ProfTax" Then
                ' These labels belong to Comp_ProfTax, and the TCAAT_DisplayFldList18 branch
                ' matches them.
                Chk_DisplayFlds.Items.Add("Name")
                ' Entries for this key go to TCAAT_DisplayFldList18. Address, Parent and the tax
                ' and pay labels that follow map to unspaced $ fields. For example, Payslip Name
                ' maps to $PayslipName.
                Chk_DisplayFlds.Items.Add("Address")
                Chk_DisplayFlds.Items.Add("Parent")
                ' The run from Tax Type to Calculation Type is the same nine labels, in the same
                ' order, as in Payroll_Salary. Both branches map them to the same field texts, so
                ' a field rename here is needed in both.
                Chk_DisplayFlds.Items.Add("Tax Type")
                Chk_DisplayFlds.Items.Add("Pay Type")
                Chk_DisplayFlds.Items.Add("Payslip Name")
                Chk_DisplayFlds.Items.Add("Attendance Type")
                Chk_DisplayFlds.Items.Add("Leave Type")
                Chk_DisplayFlds.Items.Add("Calculation Period")
                Chk_DisplayFlds.Items.Add("Rounding Method")
                Chk_DisplayFlds.Items.Add("Computation Type")
                Chk_DisplayFlds.Items.Add("Calculation Type")
                Chk_DisplayFlds.Items.Add("Pay Stat Type")
                ' Professional Tax Number is offered only in this set. It maps to
                ' $ProfessionalTaxNumber.
                Chk_DisplayFlds.Items.Add("Professional Tax Number")
                Chk_DisplayFlds.Items.Add("Opening Balance")
                Chk_DisplayFlds.Items.Add("Closing Balance")
                ' Primary Group comes after the two balances in this set, while the ledger-cost
                ' set adds it third. It maps to $_PrimaryGroup, and On Account Value on the next
                ' line maps to $_OnAccountValue.
                Chk_DisplayFlds.Items.Add("Primary Group")
                Chk_DisplayFlds.Items.Add("On Account Value")
                ' OK matches "Cah OutFlow" exactly and uses it as the header. Change both places
                ' together.
                Chk_DisplayFlds.Items.Add("Cah OutFlow")
                Chk_DisplayFlds.Items.Add("This Year Balance")
                Chk_DisplayFlds.Items.Add("Previous Year Balance")
                Chk_DisplayFlds.Items.Add("This Quarter Balance")
                Chk_DisplayFlds.Items.Add("Created On")
                Chk_DisplayFlds.Items.Add("Created By")
                Chk_DisplayFlds.Items.Add("Altered On")
                Chk_DisplayFlds.Items.Add("Altered By")
                Chk_DisplayFlds.Items.Add("Alias")

            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Payroll_Employee" Then
                ' These labels belong to Payroll_Employee, and the TCAAT_DisplayFldList19 branch
                ' matches them.
                Chk_DisplayFlds.Items.Add("Name")
                ' EmployeeDisplayName keeps its unspaced text and maps to $EmpDisplayName.
                ' CC_BreakUp shows the same field under the header Employee Name.
                Chk_DisplayFlds.Items.Add("EmployeeDisplayName")
                Chk_DisplayFlds.Items.Add("Parent")
                Chk_DisplayFlds.Items.Add("Category")
                ' The four date labels map to $DateOfBirth, $DateOfJoin, $DeactivationDate and
                ' $PFJoiningDate on OK, each being the label with its spaces removed.
                Chk_DisplayFlds.Items.Add("Date Of Birth")
                Chk_DisplayFlds.Items.Add("Date Of Join")
                Chk_DisplayFlds.Items.Add("Deactivation Date")
                Chk_DisplayFlds.Items.Add("PF Joining Date")
                Chk_DisplayFlds.Items.Add("Bank Details")
                ' Function, Location, Designation and Gender map to plain $ fields of the same
                ' text in TCAAT_DisplayFldList19.
                Chk_DisplayFlds.Items.Add("Function")
                Chk_DisplayFlds.Items.Add("Location")
                Chk_DisplayFlds.Items.Add("Designation")
                ' PF Account Number maps to $PFAccountNumber. FPA Account No, near the end of the
                ' set, maps to a different field.
                Chk_DisplayFlds.Items.Add("PF Account Number")
                Chk_DisplayFlds.Items.Add("PAN")
                Chk_DisplayFlds.Items.Add("Gender")
                Chk_DisplayFlds.Items.Add("Email Id")
                Chk_DisplayFlds.Items.Add("Bank Account No")
                Chk_DisplayFlds.Items.Add("Bank Branch")
                Chk_DisplayFlds.Items.Add("FPA Account No")
                Chk_DisplayFlds.Items.Add("Alias")

            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Payroll_Salary" Then
                ' These labels belong to Payroll_Salary, and the TCAAT_DisplayFldList20 branch
                ' matches them.
                Chk_DisplayFlds.Items.Add("Name")
                ' Payroll_Salary has no Parent label, so Address is index 1. Entries for this key
                ' go to TCAAT_DisplayFldList20.
                Chk_DisplayFlds.Items.Add("Address")
                Chk_DisplayFlds.Items.Add("Tax Type")
                Chk_DisplayFlds.Items.Add("Pay Type")
                Chk_DisplayFlds.Items.Add("Payslip Name")
                Chk_DisplayFlds.Items.Add("Attendance Type")
                Chk_DisplayFlds.Items.Add("Leave Type")
                Chk_DisplayFlds.Items.Add("Calculation Period")
                Chk_DisplayFlds.Items.Add("Rounding Method")
                Chk_DisplayFlds.Items.Add("Computation Type")
                Chk_DisplayFlds.Items.Add("Calculation Type")
                ' IT Nature, IT Component and Service Category are offered only in this set. They
                ' map to $ITNature, $ITComponent and $ServiceCategory.
                Chk_DisplayFlds.Items.Add("IT Nature")
                Chk_DisplayFlds.Items.Add("IT Component")
                Chk_DisplayFlds.Items.Add("Service Category")
                Chk_DisplayFlds.Items.Add("Is Cost Center On")
                ' Use For Gratuity and Is TDS Projected, added right after Show In Payslip, map to
                ' $UseForGratuity and $IsTDSProjected.
                Chk_DisplayFlds.Items.Add("Show In Payslip")
                Chk_DisplayFlds.Items.Add("Use For Gratuity")
                Chk_DisplayFlds.Items.Add("Is TDS Projected")
                ' Calculation Basis and Rounding Limit map to $CalculationBasis and
                ' $RoundingLimit, each the label with its spaces removed.
                Chk_DisplayFlds.Items.Add("Calculation Basis")
                Chk_DisplayFlds.Items.Add("Rounding Limit")
                ' In the balance block, Opening Balance maps to plain $OpeningBalance, while
                ' Closing Balance, Primary Group and On Account Value map to $_ fields, as in the
                ' professional tax branch.
                Chk_DisplayFlds.Items.Add("Opening Balance")
                Chk_DisplayFlds.Items.Add("Closing Balance")
                Chk_DisplayFlds.Items.Add("Primary Group")
                Chk_DisplayFlds.Items.Add("On Account Value")
                Chk_DisplayFlds.Items.Add("This Year Balance")
                Chk_DisplayFlds.Items.Add("Previous Year Balance")
                Chk_DisplayFlds.Items.Add("This Quarter Balance")
                Chk_DisplayFlds.Items.Add("Previous Quarter Balance")
                Chk_DisplayFlds.Items.Add("Created On")
                Chk_DisplayFlds.Items.Add("Created By")
                Chk_DisplayFlds.Items.Add("Altered On")
                Chk_DisplayFlds.Items.Add("Altered By")
                Chk_DisplayFlds.Items.Add("Alias")

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Translates the checked labels into entries for the list tied to the current key.
    ''' Accounting_ListofLedger goes to TCAAT_DisplayFldList. Accounting_LedgerGrp goes to
    ''' TCAAT_DisplayFldList1, and the rest follow in order: Accounting_VoucherType 2,
    ''' Accounting_GrpConfig 3, Accounting_ExpenseLedger 4, Accounting_GSTRelatedLedger 5,
    ''' Inventory_Godowns 6, Inventory_StackItemList 7, Inventory_ItemConfig 8, Inventory_Balances
    ''' 9, Inventory_CategoryAnalysis 10, Inventory_GrpSummary 11, CC_BreakUp 12,
    ''' CC_LedgerCostBreakUp 13, CC_CostCategoty 14, CC_CategorySummary 15, Comp_ITClassification
    ''' 16, Comp_TDSRates 17, Comp_ProfTax 18, Payroll_Employee 19 and Payroll_Salary 20. Entries
    ''' are only appended, and nothing here clears a list. Each run for a key therefore adds its
    ''' entries after whatever that list already holds. A label that no ElseIf matches is skipped
    ''' without notice.
    ''' </summary>
    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        ' The key is read again here rather than remembered from Load. If
        ' GlobalVariable1.TCAAT_DisplayFlds changed while the dialog was open, the branch for the
        ' new key would run. Only labels that also appear in that branch would then be added to
        ' its list.
        Try
            If GlobalVariable1.TCAAT_DisplayFlds = "Accounting_ListofLedger" Or GlobalVariable1.TCAAT_DisplayFlds = "Accounting_RevenueLedgers" Then
                ' CheckedItems yields the checked entries in list-index order, not in the order
                ' they were clicked. The columns therefore come out in the order Load added the
                ' labels. With nothing checked, Count - 1 is -1 and the loop body never runs, so
                ' TCAAT_DisplayFldList keeps whatever it held. Worked example: with Name and
                ' PreviousYearBalance checked, the list gains "$Name As [Name]" and then
                ' "$_PrevYearBalance As [PreviousYearBalance]", two entries in that order.
                For i As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    ' Each ElseIf calls CheckedItems.Item(i).ToString again, so a label near the
                    ' end of the chain, such as Cess, is compared with every earlier text before
                    ' it matches. The items are strings, so ToString returns the text Load added.
                    ' A label that matches nothing falls through End If, and the loop moves on to
                    ' i + 1.
                    If Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Name" Then
                        ' The text before As is the field read, and the bracketed text after it is
                        ' the column header, which always equals the checkbox label. In the
                        ' branches below, the two halves often differ, so change only the half
                        ' that is meant to change.
                        TCAAT_DisplayFldList.Add("$Name As [Name]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Parent" Then
                        TCAAT_DisplayFldList.Add("$Parent As [Parent]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "PrimaryGroup" Then
                        TCAAT_DisplayFldList.Add("$_PrimaryGroup As [PrimaryGroup]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "OpeningBalance" Then
                        TCAAT_DisplayFldList.Add("$OpeningBalance As [OpeningBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ClosingBalance" Then
                        TCAAT_DisplayFldList.Add("$_ClosingBalance As [ClosingBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "OnAccountValue" Then
                        TCAAT_DisplayFldList.Add("$_OnAccountValue As [OnAccountValue]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "CashInFlow" Then
                        TCAAT_DisplayFldList.Add("$_CashInFlow As [CashInFlow]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "CashOutFlow" Then
                        TCAAT_DisplayFldList.Add("$_CashOutFlow As [CashOutFlow]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ThisYearBalance" Then
                        TCAAT_DisplayFldList.Add("$_ThisYearBalance As [ThisYearBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "PreviousYearBalance" Then
                        ' PreviousYearBalance reads $_PrevYearBalance, and PreviousQuarterBalance
                        ' likewise reads $_PrevQuarterBalance. Only the header uses the long form.
                        TCAAT_DisplayFldList.Add("$_PrevYearBalance As [PreviousYearBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ThisQuarterBalance" Then
                        TCAAT_DisplayFldList.Add("$_ThisQuarterBalance As [ThisQuarterBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "PreviousQuarterBalance" Then
                        TCAAT_DisplayFldList.Add("$_PrevQuarterBalance As [PreviousQuarterBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "AlteredOn" Then
                        TCAAT_DisplayFldList.Add("$AlteredOn As [AlteredOn]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "AlteredBy" Then
                        TCAAT_DisplayFldList.Add("$AlteredBy As [AlteredBy]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "CreditLimit" Then
                        TCAAT_DisplayFldList.Add("$CreditLimit As [CreditLimit]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "CreatedOn" Then
                        ' The label CreatedOn reads $CreatedDate, while the header stays
                        ' CreatedOn.
                        TCAAT_DisplayFldList.Add("$CreatedDate As [CreatedOn]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "CreatedBy" Then
                        TCAAT_DisplayFldList.Add("$CreatedBy As [CreatedBy]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Alias" Then
                        ' Every branch that offers a plain Alias label writes "$Alias As [Alias]".
                        ' Only Comp_ITClassification reaches that same entry through a different
                        ' label text.
                        TCAAT_DisplayFldList.Add("$Alias As [Alias]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "GSTApplicable" Then
                        TCAAT_DisplayFldList.Add("$GSTApplicable As [GSTApplicable]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "GSTRegistrationType" Then
                        TCAAT_DisplayFldList.Add("$GSTRegistrationType As [GSTRegistrationType]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "GSTType" Then
                        TCAAT_DisplayFldList.Add("$GSTType As [GSTType]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "PartyGSTIN" Then
                        TCAAT_DisplayFldList.Add("$PartyGSTIN As [PartyGSTIN]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "HSNDescription" Then
                        TCAAT_DisplayFldList.Add("$_HSNDescription As [HSNDescription]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "HSNCode" Then
                        TCAAT_DisplayFldList.Add("$_HSNCode As [HSNCode]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "IGST" Then
                        ' The three tax labels read $_IntegratedTax, $_CentralTax and $_StateTax,
                        ' under the short headers IGST, CGST and SGST.
                        TCAAT_DisplayFldList.Add("$_IntegratedTax As [IGST]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "CGST" Then
                        TCAAT_DisplayFldList.Add("$_CentralTax As [CGST]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "SGST" Then
                        TCAAT_DisplayFldList.Add("$_StateTax As [SGST]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Cess" Then
                        TCAAT_DisplayFldList.Add("$_Cess As [Cess]")
                    End If
                Next
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Accounting_LedgerGrp" Then
                ' Accounting_LedgerGrp writes to TCAAT_DisplayFldList1. Here OpeningBalance reads
                ' $_OpeningBalance, where the ledger-list branch reads $OpeningBalance. Each
                ' branch carries its own field names, so a label shared between branches does not
                ' mean the same source field.
                For i As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    ' The ElseIf chain is exclusive, so within one press of OK each checked label
                    ' adds at most one entry. Only a label that appears twice in the list could
                    ' produce two identical entries.
                    If Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Name" Then
                        TCAAT_DisplayFldList1.Add("$Name As [Name]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Parent" Then
                        TCAAT_DisplayFldList1.Add("$Parent As [Parent]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "PrimaryGroup" Then
                        TCAAT_DisplayFldList1.Add("$_PrimaryGroup As [PrimaryGroup]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "GrandParent" Then
                        TCAAT_DisplayFldList1.Add("$_GrandParent As [GrandParent]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "OpeningBalance" Then
                        TCAAT_DisplayFldList1.Add("$_OpeningBalance As [OpeningBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ClosingBalance" Then
                        TCAAT_DisplayFldList1.Add("$_ClosingBalance As [ClosingBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "DebitOpeningBalance" Then
                        TCAAT_DisplayFldList1.Add("$_DebitOpeningBalance As [DebitOpeningBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "DebitTotals" Then
                        TCAAT_DisplayFldList1.Add("$_DebitTotals As [DebitTotals]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "DebitClosingBalance" Then
                        TCAAT_DisplayFldList1.Add("$_DebitClosingBalance As [DebitClosingBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "CreditOpeningBalance" Then
                        TCAAT_DisplayFldList1.Add("$_CreditOpeningBalance As [CreditOpeningBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "CreditTotals" Then
                        TCAAT_DisplayFldList1.Add("$_CreditTotals As [CreditTotals]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "CreditClosingBalance" Then
                        TCAAT_DisplayFldList1.Add("$_CreditClosingBalance As [CreditClosingBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "OverdueBills" Then
                        TCAAT_DisplayFldList1.Add("$_OverdueBills As [OverdueBills]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "CashInFlow" Then
                        TCAAT_DisplayFldList1.Add("$_CashInFlow As [CashInFlow]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "CashOutFlow" Then
                        TCAAT_DisplayFldList1.Add("$_CashOutFlow As [CashOutFlow]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ThisYearBalance" Then
                        TCAAT_DisplayFldList1.Add("$_ThisYearBalance As [ThisYearBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "PreviousYearBalance" Then
                        TCAAT_DisplayFldList1.Add("$_PrevYearBalance As [PreviousYearBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ThisQuarterBalance" Then
                        TCAAT_DisplayFldList1.Add("$_ThisQuarterBalance As [ThisQuarterBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "PreviousQuarterBalance" Then
                        TCAAT_DisplayFldList1.Add("$_PrevQuarterBalance As [PreviousQuarterBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "CreatedOn" Then
                        TCAAT_DisplayFldList1.Add("$CreatedDate As [CreatedOn]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "CreatedBy" Then
                        TCAAT_DisplayFldList1.Add("$CreatedBy As [CreatedBy]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "AlteredOn" Then
                        TCAAT_DisplayFldList1.Add("$AlteredOn As [AlteredOn]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "AlteredBy" Then
                        TCAAT_DisplayFldList1.Add("$AlteredBy As [AlteredBy]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Alias" Then
                        TCAAT_DisplayFldList1.Add("$Alias As [Alias]")

                    End If
                Next
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Accounting_VoucherType" Then
                ' Accounting_VoucherType writes to TCAAT_DisplayFldList2. Load offers fifteen
                ' labels and each matches one ElseIf, so one OK adds at most fifteen entries.
                ' AsMfgJournal reads $AsMfgJrnl.
                For i As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    ' Worked example: with Alias and AsMfgJournal checked, "$AsMfgJrnl As
                    ' [AsMfgJournal]" at index 7 is appended to TCAAT_DisplayFldList2 before
                    ' "$Alias As [Alias]" at index 14.
                    If Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Name" Then
                        TCAAT_DisplayFldList2.Add("$Name As [Name]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Parent" Then
                        TCAAT_DisplayFldList2.Add("$Parent As [Parent]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "MailingName" Then
                        TCAAT_DisplayFldList2.Add("$MailingName As [MailingName]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "NumberingMethod" Then
                        TCAAT_DisplayFldList2.Add("$NumberingMethod As [NumberingMethod]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "PreventDuplicates" Then
                        TCAAT_DisplayFldList2.Add("$PreventDuplicates As [PreventDuplicates]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "LastNumber" Then
                        TCAAT_DisplayFldList2.Add("$LastNumber As [LastNumber]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "AffectsStock" Then
                        TCAAT_DisplayFldList2.Add("$AffectsStock As [AffectsStock]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "AsMfgJournal" Then
                        TCAAT_DisplayFldList2.Add("$AsMfgJrnl As [AsMfgJournal]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "IsTaxInvoice" Then
                        TCAAT_DisplayFldList2.Add("$IsTaxInvoice As [IsTaxInvoice]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "UseForExciseTraderInvoice" Then
                        TCAAT_DisplayFldList2.Add("$UseForExciseTraderInvoice As [UseForExciseTraderInvoice]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "UseForExcise" Then
                        TCAAT_DisplayFldList2.Add("$UseForExcise As [UseForExcise]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "BeginningNumber" Then
                        TCAAT_DisplayFldList2.Add("$BeginningNumber As [BeginningNumber]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "TotalVouchers" Then
                        TCAAT_DisplayFldList2.Add("$_TotalVouchers As [TotalVouchers]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "CancelledVouchers" Then
                        TCAAT_DisplayFldList2.Add("$_CancelledVouchers As [CancelledVouchers]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Alias" Then
                        TCAAT_DisplayFldList2.Add("$Alias As [Alias]")
                    End If
                Next
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Accounting_GrpConfig" Then
                ' Accounting_GrpConfig writes to TCAAT_DisplayFldList3, with fourteen labels.
                ' IsReserved, HasBillwise and HasCostCentres read $_ fields, and the flag labels
                ' above them read plain $ fields.
                For i As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    ' Worked example: with IsReserved and Name checked, TCAAT_DisplayFldList3
                    ' gains "$Name As [Name]" and then "$_IsReserved As [IsReserved]", following
                    ' index order 0 then 10.
                    If Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Name" Then
                        TCAAT_DisplayFldList3.Add("$Name As [Name]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Parent" Then
                        TCAAT_DisplayFldList3.Add("$Parent As [Parent]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "PrimaryGroup" Then
                        TCAAT_DisplayFldList3.Add("$_PrimaryGroup As [PrimaryGroup]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "IsBillWiseOn" Then
                        TCAAT_DisplayFldList3.Add("$IsBillWiseOn As [IsBillWiseOn]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "IsCostCentresOn" Then
                        TCAAT_DisplayFldList3.Add("$IsCostCentresOn As [IsCostCentresOn]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "IsSubLedger" Then
                        TCAAT_DisplayFldList3.Add("$IsSubLedger As [IsSubLedger]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "IsRevenue" Then
                        TCAAT_DisplayFldList3.Add("$IsRevenue As [IsRevenue]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "AffectsGrossProfit" Then
                        TCAAT_DisplayFldList3.Add("$AffectsGrossProfit As [AffectsGrossProfit]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "IsDeemedPositive" Then
                        TCAAT_DisplayFldList3.Add("$IsDeemedPositive As [IsDeemedPositive]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "TrackNegativeBalances" Then
                        TCAAT_DisplayFldList3.Add("$TrackNegativeBalances As [TrackNegativeBalances]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "IsReserved" Then
                        TCAAT_DisplayFldList3.Add("$_IsReserved As [IsReserved]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "HasBillwise" Then
                        TCAAT_DisplayFldList3.Add("$_HasBillwise As [HasBillwise]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "HasCostCentres" Then
                        TCAAT_DisplayFldList3.Add("$_HasCostCentres As [HasCostCentres]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Alias" Then
                        TCAAT_DisplayFldList3.Add("$Alias As [Alias]")
                    End If
                Next
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Accounting_ExpenseLedger" Then
                ' Accounting_ExpenseLedger writes to TCAAT_DisplayFldList4. LedgerName reads $Name
                ' and ParentGroup reads $Parent, so the headers stay LedgerName and ParentGroup
                ' while the values come from the usual name fields.
                For i As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    ' Worked example: with ParentGroup and PrevYearBalance checked,
                    ' TCAAT_DisplayFldList4 gains "$Parent As [ParentGroup]" and then
                    ' "$_PrevYearBalance As [PrevYearBalance]".
                    If Chk_DisplayFlds.CheckedItems.Item(i).ToString = "LedgerName" Then
                        TCAAT_DisplayFldList4.Add("$Name As [LedgerName]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ParentGroup" Then
                        TCAAT_DisplayFldList4.Add("$Parent As [ParentGroup]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "PrimaryGroup" Then
                        TCAAT_DisplayFldList4.Add("$_PrimaryGroup As [PrimaryGroup]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "OpeningBalance" Then
                        TCAAT_DisplayFldList4.Add("$OpeningBalance As [OpeningBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ClosingBalance" Then
                        TCAAT_DisplayFldList4.Add("$_ClosingBalance As [ClosingBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ThisYearBalance" Then
                        TCAAT_DisplayFldList4.Add("$_ThisYearBalance As [ThisYearBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "PrevYearBalance" Then
                        TCAAT_DisplayFldList4.Add("$_PrevYearBalance As [PrevYearBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ThisQuarterBalance" Then
                        TCAAT_DisplayFldList4.Add("$_ThisQuarterBalance As [ThisQuarterBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "PrevQuarterBalance" Then
                        TCAAT_DisplayFldList4.Add("$_PrevQuarterBalance As [PrevQuarterBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "AlteredOn" Then
                        TCAAT_DisplayFldList4.Add("$AlteredOn As [AlteredOn]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "IsBillWiseOn" Then
                        TCAAT_DisplayFldList4.Add("$IsBillWiseOn As [IsBillWiseOn]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "IsCostCentresOn" Then
                        TCAAT_DisplayFldList4.Add("$IsCostCentresOn As [IsCostCentresOn]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "IsTDSExpense" Then
                        TCAAT_DisplayFldList4.Add("$IsTDSExpense As [IsTDSExpense]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Alias" Then
                        TCAAT_DisplayFldList4.Add("$Alias As [Alias]")
                    End If
                Next
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Accounting_GSTRelatedLedger" Then
                ' Accounting_GSTRelatedLedger writes to TCAAT_DisplayFldList5. Its labels share
                ' names with other branches but not always sources. LedgerName reads $Name,
                ' Address reads $MailingName, State reads $LedStateName and Country reads
                ' $CountryName.
                For i As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    ' Worked example: with Country and LedgerName checked, TCAAT_DisplayFldList5
                    ' gains "$Name As [LedgerName]" first, then "$CountryName As [Country]",
                    ' because LedgerName is index 0 and Country is index 5.
                    If Chk_DisplayFlds.CheckedItems.Item(i).ToString = "LedgerName" Then
                        TCAAT_DisplayFldList5.Add("$Name As [LedgerName]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Parent" Then
                        TCAAT_DisplayFldList5.Add("$Parent As [Parent]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "PrimaryGroup" Then
                        TCAAT_DisplayFldList5.Add("$_PrimaryGroup As [PrimaryGroup]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Address" Then
                        TCAAT_DisplayFldList5.Add("$MailingName As [Address]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "State" Then
                        TCAAT_DisplayFldList5.Add("$LedStateName As [State]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Country" Then
                        TCAAT_DisplayFldList5.Add("$CountryName As [Country]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "GSTApplicable" Then
                        TCAAT_DisplayFldList5.Add("$GSTApplicable As [GSTApplicable]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "GSTRegistrationType" Then
                        TCAAT_DisplayFldList5.Add("$GSTRegistrationType As [GSTRegistrationType]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "GSTType" Then
                        TCAAT_DisplayFldList5.Add("$GSTType As [GSTType]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "PartyGSTIN" Then
                        TCAAT_DisplayFldList5.Add("$PartyGSTIN As [PartyGSTIN]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "GSTDutyHead" Then
                        TCAAT_DisplayFldList5.Add("$GSTDutyHead As [GSTDutyHead]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "GSTTypeofSupply" Then
                        TCAAT_DisplayFldList5.Add("$GSTTypeofSupply As [GSTTypeofSupply]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "GSTNatureofSupply" Then
                        TCAAT_DisplayFldList5.Add("$GSTNatureofSupply As [GSTNatureofSupply]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "GSTAppropriateTo" Then
                        TCAAT_DisplayFldList5.Add("$GSTAppropriateTo As [GSTAppropriateTo]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "OpeningBalance" Then
                        TCAAT_DisplayFldList5.Add("$OpeningBalance As [OpeningBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ClosingBalance" Then
                        TCAAT_DisplayFldList5.Add("$_ClosingBalance As [ClosingBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Alias" Then
                        TCAAT_DisplayFldList5.Add("$Alias As [Alias]")
                    End If
                Next
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Inventory_Godowns" Then
                ' Inventory_Godowns writes to TCAAT_DisplayFldList6. The plural label
                ' ExciseManufacturerTypes reads the singular $ExciseManufacturerType. The balance
                ' and value labels all read $_ fields.
                For i As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    If Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Name" Then
                        TCAAT_DisplayFldList6.Add("$Name As [Name]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Address" Then
                        TCAAT_DisplayFldList6.Add("$Address As [Address]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ExciseRegistrationType" Then
                        TCAAT_DisplayFldList6.Add("$ExciseRegistrationType As [ExciseRegistrationType]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ExciseManufacturerTypes" Then
                        TCAAT_DisplayFldList6.Add("$ExciseManufacturerType As [ExciseManufacturerTypes]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "TaxUnitName" Then
                        TCAAT_DisplayFldList6.Add("$TaxUnitName As [TaxUnitName]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "OpeningBalance" Then
                        TCAAT_DisplayFldList6.Add("$_OpeningBalance As [OpeningBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ClosingBalance" Then
                        TCAAT_DisplayFldList6.Add("$_ClosingBalance As [ClosingBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "CreditTotals" Then
                        TCAAT_DisplayFldList6.Add("$_CreditTotals As [CreditTotals]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "DebitTotals" Then
                        TCAAT_DisplayFldList6.Add("$_DebitTotals As [DebitTotals]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "OpeningValue" Then
                        TCAAT_DisplayFldList6.Add("$_OpeningValue As [OpeningValue]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ClosingValue" Then
                        TCAAT_DisplayFldList6.Add("$_ClosingValue As [ClosingValue]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "InwardValue" Then
                        TCAAT_DisplayFldList6.Add("$_InwardValue As [InwardValue]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "OutwardValue" Then
                        TCAAT_DisplayFldList6.Add("$_OutwardValue As [OutwardValue]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ThisYearBalance" Then
                        TCAAT_DisplayFldList6.Add("$_ThisYearBalance As [ThisYearBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "PreviousYearBalance" Then
                        TCAAT_DisplayFldList6.Add("$_PrevYearBalance As [PreviousYearBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ThisQuarterBalance" Then
                        TCAAT_DisplayFldList6.Add("$_ThisQuarterBalance As [ThisQuarterBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "PreviousQuarterBalance" Then
                        TCAAT_DisplayFldList6.Add("$_PrevQuarterBalance As [PreviousQuarterBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Alias" Then
                        TCAAT_DisplayFldList6.Add("$Alias As [Alias]")

                    End If
                Next
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Inventory_StackItemList" Then
                ' Inventory_StackItemList writes to TCAAT_DisplayFldList7. At 33 labels, this is
                ' the longest set. Several read shortened fields: BasicQuantity from $BasicQty,
                ' MinOrderBase from $MinimumOrderBase, LastSaleQuantity from $_LastSaleQty, and
                ' the LastPurchase labels from $_LastPurc fields.
                For i As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    If Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Name" Then
                        TCAAT_DisplayFldList7.Add("$Name As [Name]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Parent" Then
                        TCAAT_DisplayFldList7.Add("$Parent As [Parent]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Category" Then
                        TCAAT_DisplayFldList7.Add("$Category As [Category]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "BaseUnits" Then
                        TCAAT_DisplayFldList7.Add("$BaseUnits As [BaseUnits]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "OpeningBalance" Then
                        TCAAT_DisplayFldList7.Add("$OpeningBalance As [OpeningBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "BasicValue" Then
                        TCAAT_DisplayFldList7.Add("$BasicValue As [BasicValue]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "BasicQuantity" Then
                        TCAAT_DisplayFldList7.Add("$BasicQty As [BasicQuantity]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ReorderBase" Then
                        TCAAT_DisplayFldList7.Add("$ReorderBase As [ReorderBase]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "MinOrderBase" Then
                        TCAAT_DisplayFldList7.Add("$MinimumOrderBase As [MinOrderBase]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "OpeningRate" Then
                        TCAAT_DisplayFldList7.Add("$OpeningRate As [OpeningRate]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "InwardQuantity" Then
                        TCAAT_DisplayFldList7.Add("$_InwardQuantity As [InwardQuantity]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "OutwardQuantity" Then
                        TCAAT_DisplayFldList7.Add("$_OutwardQuantity As [OutwardQuantity]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ClosingBalance" Then
                        TCAAT_DisplayFldList7.Add("$_ClosingBalance As [ClosingBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "OpeningValue" Then
                        TCAAT_DisplayFldList7.Add("$OpeningValue As [OpeningValue]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "InwardValue" Then
                        TCAAT_DisplayFldList7.Add("$_InwardValue As [InwardValue]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "OutwardValue" Then
                        TCAAT_DisplayFldList7.Add("$_OutwardValue As [OutwardValue]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ClosingValue" Then
                        TCAAT_DisplayFldList7.Add("$_ClosingValue As [ClosingValue]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ClosingRate" Then
                        TCAAT_DisplayFldList7.Add("$_ClosingRate As [ClosingRate]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "LastSaleDate" Then
                        TCAAT_DisplayFldList7.Add("$_LastSaleDate As [LastSaleDate]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "LastSaleParty" Then
                        TCAAT_DisplayFldList7.Add("$_LastSaleParty As [LastSaleParty]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "LastSalePrice" Then
                        TCAAT_DisplayFldList7.Add("$_LastSalePrice As [LastSalePrice]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "LastSaleQuantity" Then
                        TCAAT_DisplayFldList7.Add("$_LastSaleQty As [LastSaleQuantity]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "LastPurchaseDate" Then
                        TCAAT_DisplayFldList7.Add("$_LastPurcDate As [LastPurchaseDate]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "LastPurchaseParty" Then
                        TCAAT_DisplayFldList7.Add("$_LastPurcParty As [LastPurchaseParty]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "LastPurchasePrice" Then
                        TCAAT_DisplayFldList7.Add("$_LastPurcPrice As [LastPurchasePrice]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "LastPruchaseCost" Then
                        ' The label "LastPruchaseCost" is matched exactly as Load adds it. The
                        ' alias carries the same spelling, so the column header reads that way.
                        ' The value comes from $_LastPurcCost.
                        TCAAT_DisplayFldList7.Add("$_LastPurcCost As [LastPruchaseCost]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "LastPurchaseQuantity" Then
                        TCAAT_DisplayFldList7.Add("$_LastPurcQty As [LastPurchaseQuantity]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Consumption" Then
                        TCAAT_DisplayFldList7.Add("$_Consumption As [Consumption]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ThisYearBalance" Then
                        TCAAT_DisplayFldList7.Add("$_ThisYearBalance As [ThisYearBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "PreviousYearBalance" Then
                        TCAAT_DisplayFldList7.Add("$_PrevYearBalance As [PreviousYearBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ThisQuarterBalance" Then
                        TCAAT_DisplayFldList7.Add("$_ThisQuarterBalance As [ThisQuarterBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "PreviousQuarterBalance" Then
                        TCAAT_DisplayFldList7.Add("$_PrevQuarterBalance As [PreviousQuarterBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Alias" Then
                        TCAAT_DisplayFldList7.Add("$Alias As [Alias]")
                    End If
                Next
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Inventory_ItemConfig" Then
                ' Inventory_ItemConfig writes to TCAAT_DisplayFldList8. BasicUnits reads
                ' $BaseUnits, so the header and the field name differ by one word.
                For i As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1

                    If Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Name" Then
                        TCAAT_DisplayFldList8.Add("$Name As [Name]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "PriceLevel" Then
                        TCAAT_DisplayFldList8.Add("$PriceLevel As [PriceLevel]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Parent" Then
                        TCAAT_DisplayFldList8.Add("$Parent As [Parent]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Category" Then
                        TCAAT_DisplayFldList8.Add("$Category As [Category]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "CostingMethod" Then
                        TCAAT_DisplayFldList8.Add("$CostingMethod As [CostingMethod]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ValuationMethod" Then
                        TCAAT_DisplayFldList8.Add("$ValuationMethod As [ValuationMethod]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "BasicUnits" Then
                        TCAAT_DisplayFldList8.Add("$BaseUnits As [BasicUnits]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "AdditionalUnits" Then
                        TCAAT_DisplayFldList8.Add("$AdditionalUnits As [AdditionalUnits]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ExciseItemClassification" Then
                        TCAAT_DisplayFldList8.Add("$ExciseItemClassification As [ExciseItemClassification]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ReOrderPeriod" Then
                        TCAAT_DisplayFldList8.Add("$ReOrderPeriod As [ReOrderPeriod]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "MinOrderPeriod" Then
                        TCAAT_DisplayFldList8.Add("$MinOrderPeriod As [MinOrderPeriod]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ReOrderAsHigher" Then
                        TCAAT_DisplayFldList8.Add("$ReOrderAsHigher As [ReOrderAsHigher]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "MinOrderasHigher" Then
                        ' The label is matched with a lower-case "as", exactly as Load adds it,
                        ' while the field read is $MinOrderAsHigher. The header keeps the label's
                        ' spelling.
                        TCAAT_DisplayFldList8.Add("$MinOrderAsHigher As [MinOrderasHigher]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ReOrderPeriodLength" Then
                        TCAAT_DisplayFldList8.Add("$ReOrderPeriodLength As [ReOrderPeriodLength]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "MinOrderPeriodLength" Then
                        TCAAT_DisplayFldList8.Add("$MinOrderPeriodLength As [MinOrderPeriodLength]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "MinOrderRoundLimit" Then
                        TCAAT_DisplayFldList8.Add("$MinOrderRoundLimit As [MinOrderRoundLimit]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Alias" Then
                        TCAAT_DisplayFldList8.Add("$Alias As [Alias]")
                    End If
                Next
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Inventory_Balances" Then
                ' Inventory_Balances writes to TCAAT_DisplayFldList9, with sixteen labels. The
                ' single label Inward reads $_CreditTotals. No Outward quantity label is offered,
                ' only Inward.
                For i As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    If Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Name" Then
                        TCAAT_DisplayFldList9.Add("$Name As [Name]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Parent" Then
                        TCAAT_DisplayFldList9.Add("$Parent As [Parent]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "BaseUnits" Then
                        ' BaseUnits here reads $_BaseUnits, with the underscore. The stock item
                        ' branch reads plain $BaseUnits for a label of the same text.
                        TCAAT_DisplayFldList9.Add("$_BaseUnits As [BaseUnits]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "OpeningBalance" Then
                        TCAAT_DisplayFldList9.Add("$_OpeningBalance As [OpeningBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Inward" Then
                        ' The header Inward is filled from $_CreditTotals. Keep this pairing in
                        ' mind if the label is renamed.
                        TCAAT_DisplayFldList9.Add("$_CreditTotals As [Inward]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ClosingBalance" Then
                        TCAAT_DisplayFldList9.Add("$_ClosingBalance As [ClosingBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "OpeningValue" Then
                        TCAAT_DisplayFldList9.Add("$_OpeningValue As [OpeningValue]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "InwardValue" Then
                        TCAAT_DisplayFldList9.Add("$_InwardValue As [InwardValue]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "OutwardValue" Then
                        TCAAT_DisplayFldList9.Add("$_OutwardValue As [OutwardValue]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Consumption" Then
                        TCAAT_DisplayFldList9.Add("$_Consumption As [Consumption]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ClosingValue" Then
                        TCAAT_DisplayFldList9.Add("$_ClosingValue As [ClosingValue]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ThisYearBalance" Then
                        TCAAT_DisplayFldList9.Add("$_ThisYearBalance As [ThisYearBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "PreviousYearBalance" Then
                        TCAAT_DisplayFldList9.Add("$_PrevYearBalance As [PreviousYearBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ThisQuarterBalance" Then
                        TCAAT_DisplayFldList9.Add("$_ThisQuarterBalance As [ThisQuarterBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "PreviousQuarterBalance" Then
                        TCAAT_DisplayFldList9.Add("$_PrevQuarterBalance As [PreviousQuarterBalance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Alias" Then
                        TCAAT_DisplayFldList9.Add("$Alias As [Alias]")

                    End If
                Next
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Inventory_CategoryAnalysis" Then
                ' Inventory_CategoryAnalysis writes to TCAAT_DisplayFldList10. Its labels contain
                ' spaces and trailing dots, such as "OB Nos.", and they are matched and written
                ' into the brackets exactly as they stand.
                For i As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    If Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Name" Then
                        TCAAT_DisplayFldList10.Add("$Name As [Name]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Parent" Then
                        TCAAT_DisplayFldList10.Add("$Parent As [Parent]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "As Original" Then
                        TCAAT_DisplayFldList10.Add("$AsOriginal As [As Original]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Type" Then
                        TCAAT_DisplayFldList10.Add("$Type As [Type]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "OB Nos." Then
                        ' The four Nos. labels read $_OpeningBalance, $_CreditTotals,
                        ' $_DebitTotals and $_ClosingBalance in turn. Inward Total Nos. takes the
                        ' credit totals and Outward Total Nos. the debit totals.
                        TCAAT_DisplayFldList10.Add("$_OpeningBalance As [OB Nos.]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Inward Total Nos." Then
                        TCAAT_DisplayFldList10.Add("$_CreditTotals As [Inward Total Nos.]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Outward Total Nos." Then
                        TCAAT_DisplayFldList10.Add("$_DebitTotals As [Outward Total Nos.]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Closing Balance Nos." Then
                        TCAAT_DisplayFldList10.Add("$_ClosingBalance As [Closing Balance Nos.]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Opening Value" Then
                        TCAAT_DisplayFldList10.Add("$_OpeningValue As [Opening Value]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Inward Value" Then
                        TCAAT_DisplayFldList10.Add("$_InwardValue As [Inward Value]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Outward Value" Then
                        TCAAT_DisplayFldList10.Add("$_OutwardValue As [Outward Value]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Closing Value" Then
                        TCAAT_DisplayFldList10.Add("$_ClosingValue As [Closing Value]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "This Year Balance" Then
                        TCAAT_DisplayFldList10.Add("$_ThisYearBalance As [This Year Balance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Previous Year Balance" Then
                        TCAAT_DisplayFldList10.Add("$_PrevYearBalance As [Previous Year Balance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "This Quarter Balance" Then
                        TCAAT_DisplayFldList10.Add("$_ThisQuarterBalance As [This Quarter Balance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Previous Quarter Balance" Then
                        TCAAT_DisplayFldList10.Add("$_PrevQuarterBalance As [Previous Quarter Balance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Alias" Then
                        TCAAT_DisplayFldList10.Add("$Alias As [Alias]")

                    End If
                Next
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Inventory_GrpSummary" Then
                ' Inventory_GrpSummary writes to TCAAT_DisplayFldList11. Load disables the list
                ' for this key, so the checked set here is whatever the Select All handler left.
                For i As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    If Chk_DisplayFlds.CheckedItems.Item(i).ToString = "AccName" Then
                        ' In this branch and the CC_CategorySummary one, each entry is the bare
                        ' label text, with no $ field and no As alias. Every other branch writes
                        ' the "$Field As [Label]" form. Worked example: with all four checked,
                        ' TCAAT_DisplayFldList11 gains "AccName", "Quantity", "Rate" and "Value"
                        ' in that order.
                        TCAAT_DisplayFldList11.Add("AccName")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Quantity" Then
                        TCAAT_DisplayFldList11.Add("Quantity")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Rate" Then
                        TCAAT_DisplayFldList11.Add("Rate")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Value" Then
                        TCAAT_DisplayFldList11.Add("Value")
                    End If
                Next
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "CC_BreakUp" Then
                ' CC_BreakUp writes to TCAAT_DisplayFldList12. Several headers differ from their
                ' fields: Cost Category reads $Category, Employee Name reads $EmpDisplayName,
                ' Impacts Payroll reads $ForPayroll and Impacts JobCosting reads $ForJobCosting.
                For i As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    ' Worked example: with Altered By and Cost Category checked, "$Category As
                    ' [Cost Category]" at index 2 is appended to TCAAT_DisplayFldList12 before
                    ' "$Alterid As [Altered By]" at index 9.
                    If Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Name" Then
                        TCAAT_DisplayFldList12.Add("$Name As [Name]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Parent" Then
                        TCAAT_DisplayFldList12.Add("$Parent As [Parent]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Cost Category" Then
                        TCAAT_DisplayFldList12.Add("$Category As [Cost Category]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Employee Name" Then
                        TCAAT_DisplayFldList12.Add("$EmpDisplayName As [Employee Name]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Identity Number" Then
                        TCAAT_DisplayFldList12.Add("$IdentityNumber As [Identity Number]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Affects Stock" Then
                        TCAAT_DisplayFldList12.Add("$AffectsStock As [Affects Stock]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Impacts Payroll" Then
                        TCAAT_DisplayFldList12.Add("$ForPayroll As [Impacts Payroll]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Impacts JobCosting" Then
                        TCAAT_DisplayFldList12.Add("$ForJobCosting As [Impacts JobCosting]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Is Employee Group" Then
                        TCAAT_DisplayFldList12.Add("$IsEmployeeGroup As [Is Employee Group]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Altered By" Then
                        ' The header Altered By is filled from $Alterid in this branch.
                        ' CC_LedgerCostBreakUp reads $AlteredBy for a label of the same text.
                        TCAAT_DisplayFldList12.Add("$Alterid As [Altered By]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Alias" Then
                        TCAAT_DisplayFldList12.Add("$Alias As [Alias]")
                    End If
                Next
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "CC_LedgerCostBreakUp" Then
                ' CC_LedgerCostBreakUp writes to TCAAT_DisplayFldList13, with 24 labels. Created
                ' Date reads $CreatedDate, Pay StatType reads $PayStatType, and the cash-flow and
                ' period labels read $_ fields.
                For i As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    ' Worked example: with Audited and Primary Group checked, "$_PrimaryGroup As
                    ' [Primary Group]" at index 2 is appended before "$Audited As [Audited]" at
                    ' index 13.
                    If Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Name" Then
                        TCAAT_DisplayFldList13.Add("$Name As [Name]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Parent" Then
                        TCAAT_DisplayFldList13.Add("$Parent As [Parent]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Primary Group" Then
                        TCAAT_DisplayFldList13.Add("$_PrimaryGroup As [Primary Group]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Created Date" Then
                        TCAAT_DisplayFldList13.Add("$CreatedDate As [Created Date]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Created By" Then
                        TCAAT_DisplayFldList13.Add("$CreatedBy As [Created By]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Altered On" Then
                        TCAAT_DisplayFldList13.Add("$AlteredOn As [Altered On]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Altered By" Then
                        TCAAT_DisplayFldList13.Add("$AlteredBy As [Altered By]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Pay Type" Then
                        TCAAT_DisplayFldList13.Add("$PayType As [Pay Type]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Pay StatType" Then
                        TCAAT_DisplayFldList13.Add("$PayStatType As [Pay StatType]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Is CostCentres On" Then
                        TCAAT_DisplayFldList13.Add("$IsCostCentresOn As [Is CostCentres On]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Is Cost Tracking On" Then
                        TCAAT_DisplayFldList13.Add("$IsCostTrackingOn As [Is Cost Tracking On]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Affects Stock" Then
                        TCAAT_DisplayFldList13.Add("$AffectsStock As [Affects Stock]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ForPayroll" Then
                        TCAAT_DisplayFldList13.Add("$ForPayroll As [ForPayroll]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Audited" Then
                        TCAAT_DisplayFldList13.Add("$Audited As [Audited]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Opening Balance" Then
                        TCAAT_DisplayFldList13.Add("$OpeningBalance As [Opening Balance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Closing Balance" Then
                        TCAAT_DisplayFldList13.Add("$_ClosingBalance As [Closing Balance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Cash InFlow" Then
                        TCAAT_DisplayFldList13.Add("$_CashInFlow As [Cash InFlow]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Cash OutFlow" Then
                        TCAAT_DisplayFldList13.Add("$_CashOutFlow As [Cash OutFlow]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Performance" Then
                        TCAAT_DisplayFldList13.Add("$_Performance As [Performance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "This Year Balance" Then
                        TCAAT_DisplayFldList13.Add("$_ThisYearBalance As [This Year Balance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Prev Year Balance" Then
                        TCAAT_DisplayFldList13.Add("$_PrevYearBalance As [Prev Year Balance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "This Quarter Balance" Then
                        TCAAT_DisplayFldList13.Add("$_ThisQuarterBalance As [This Quarter Balance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Prev Quarter Balance" Then
                        TCAAT_DisplayFldList13.Add("$_PrevQuarterBalance As [Prev Quarter Balance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Alias" Then
                        TCAAT_DisplayFldList13.Add("$Alias As [Alias]")
                    End If
                Next
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "CC_CostCategoty" Then
                ' CC_CostCategoty writes to TCAAT_DisplayFldList14. The key is compared with this
                ' exact spelling in both Load and here, so the caller must set it the same way.
                ' Allocated to Revenue and Allocated to NonRevenue read $AllocateRevenue and
                ' $AllocateNonRevenue.
                For i As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    ' Load offers ten labels for this key, and each matches one ElseIf here. One
                    ' press of OK therefore adds at most ten entries to TCAAT_DisplayFldList14.
                    If Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Name" Then
                        TCAAT_DisplayFldList14.Add("$Name As [Name]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Affects Stock" Then
                        TCAAT_DisplayFldList14.Add("$AffectsStock As [Affects Stock]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Allocated to Revenue" Then
                        TCAAT_DisplayFldList14.Add("$AllocateRevenue As [Allocated to Revenue]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Allocated to NonRevenue" Then
                        TCAAT_DisplayFldList14.Add("$AllocateNonRevenue As [Allocated to NonRevenue]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Altered By" Then
                        ' As in CC_BreakUp, the header Altered By here comes from $Alterid.
                        TCAAT_DisplayFldList14.Add("$Alterid As [Altered By]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Opening Balance" Then
                        TCAAT_DisplayFldList14.Add("$_OpeningBalance As [Opening Balance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Closing Balance" Then
                        TCAAT_DisplayFldList14.Add("$_ClosingBalance As [Closing Balance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Credit Totals" Then
                        TCAAT_DisplayFldList14.Add("$_CreditTotals As [Credit Totals]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Debit Totals" Then
                        TCAAT_DisplayFldList14.Add("$_DebitTotals As [Debit Totals]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Alias" Then
                        TCAAT_DisplayFldList14.Add("$Alias As [Alias]")
                    End If
                Next
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "CC_CategorySummary" Then
                ' CC_CategorySummary writes to TCAAT_DisplayFldList15. Load disables the list for
                ' this key, so the checked set depends only on the Select All box.
                For i As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    If Chk_DisplayFlds.CheckedItems.Item(i).ToString = "AccName" Then
                        ' As in the group summary branch, each entry is the bare label with no $
                        ' prefix and no alias. With all seven checked, TCAAT_DisplayFldList15
                        ' gains AccName, OpBalDr, OpBalCr, Tr_Debit, Tr_Credit, ClBalDr and
                        ' ClBalCr in that order.
                        TCAAT_DisplayFldList15.Add("AccName")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "OpBalDr" Then
                        TCAAT_DisplayFldList15.Add("OpBalDr")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "OpBalCr" Then
                        TCAAT_DisplayFldList15.Add("OpBalCr")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Tr_Debit" Then
                        TCAAT_DisplayFldList15.Add("Tr_Debit")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Tr_Credit" Then
                        TCAAT_DisplayFldList15.Add("Tr_Credit")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ClBalDr" Then
                        TCAAT_DisplayFldList15.Add("ClBalDr")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "ClBalCr" Then
                        TCAAT_DisplayFldList15.Add("ClBalCr")
                    End If
                Next
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Comp_ITClassification" Then
                ' Comp_ITClassification writes to TCAAT_DisplayFldList16. IS IT Exempted reads
                ' $IsITExempted. The alias label is matched as "Alias Alias" further down.
                For i As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    If Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Name" Then
                        TCAAT_DisplayFldList16.Add("$Name As [Name]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Category" Then
                        TCAAT_DisplayFldList16.Add("$Category As [Category]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Tax Type" Then
                        TCAAT_DisplayFldList16.Add("$TaxType As [Tax Type]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Section" Then
                        TCAAT_DisplayFldList16.Add("$Section As [Section]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Exemption Section" Then
                        TCAAT_DisplayFldList16.Add("$ExemptionSection As [Exemption Section]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Deduction Section" Then
                        TCAAT_DisplayFldList16.Add("$DeductionSection As [Deduction Section]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "IS IT Exempted" Then
                        TCAAT_DisplayFldList16.Add("$IsITExempted As [IS IT Exempted]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Alias Alias" Then
                        TCAAT_DisplayFldList16.Add("$Alias As [Alias]")
                    End If
                Next
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Comp_TDSRates" Then
                ' Comp_TDSRates writes to TCAAT_DisplayFldList17. This set has no Name label, and
                ' the challan code comes first. Each label matches one ElseIf, so at most eleven
                ' entries are added.
                For i As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    ' TDS Rate Challan Code reads $TdsRateChallanCode in mixed case, while TDS
                    ' Rate Section reads $TDSRateSection with upper-case TDS. Each field text is
                    ' written out in its own ElseIf, so each keeps its own case.
                    If Chk_DisplayFlds.CheckedItems.Item(i).ToString = "TDS Rate Challan Code" Then
                        TCAAT_DisplayFldList17.Add("$TdsRateChallanCode As [TDS Rate Challan Code]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "TDS Rate Section" Then
                        TCAAT_DisplayFldList17.Add("$TDSRateSection As [TDS Rate Section]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Payment Type" Then
                        ' The header Payment Type is filled from $Notes.
                        TCAAT_DisplayFldList17.Add("$Notes As [Payment Type]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Section Name" Then
                        TCAAT_DisplayFldList17.Add("$SectionName As [Section Name]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "As Original" Then
                        TCAAT_DisplayFldList17.Add("$AsOriginal As [As Original]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Is Active" Then
                        TCAAT_DisplayFldList17.Add("$IsActive As [Is Active]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Marked for Deletion" Then
                        TCAAT_DisplayFldList17.Add("$MarkforDeletion As [Marked for Deletion]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Is For TCS" Then
                        TCAAT_DisplayFldList17.Add("$IsForTCS As [Is For TCS]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Alter Id" Then
                        ' The header Alter Id is filled from $Alterid, the same field that other
                        ' branches show as Altered By.
                        TCAAT_DisplayFldList17.Add("$Alterid As [Alter Id]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Single Bill Limit" Then
                        TCAAT_DisplayFldList17.Add("$SingleBillLimit As [Single Bill Limit]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Alias" Then
                        TCAAT_DisplayFldList17.Add("$Alias As [Alias]")
                    End If
                Next
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Comp_ProfTax" Then
                ' Comp_ProfTax writes to TCAAT_DisplayFldList18, with 27 labels. Created On reads
                ' $CreatedDate here, while Payroll_Salary reads $CreatedOn for a label of the same
                ' text.
                For i As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    ' Worked example: with Closing Balance and Name checked,
                    ' TCAAT_DisplayFldList18 gains "$Name As [Name]" and then "$_ClosingBalance As
                    ' [Closing Balance]", index 0 before index 15.
                    If Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Name" Then
                        TCAAT_DisplayFldList18.Add("$Name As [Name]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Address" Then
                        TCAAT_DisplayFldList18.Add("$Address As [Address]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Parent" Then
                        TCAAT_DisplayFldList18.Add("$Parent As [Parent]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Tax Type" Then
                        TCAAT_DisplayFldList18.Add("$TaxType As [Tax Type]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Pay Type" Then
                        TCAAT_DisplayFldList18.Add("$PayType As [Pay Type]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Payslip Name" Then
                        TCAAT_DisplayFldList18.Add("$PayslipName As [Payslip Name]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Attendance Type" Then
                        TCAAT_DisplayFldList18.Add("$AttendanceType As [Attendance Type]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Leave Type" Then
                        TCAAT_DisplayFldList18.Add("$LeaveType As [Leave Type]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Calculation Period" Then
                        TCAAT_DisplayFldList18.Add("$CalculationPeriod As [Calculation Period]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Rounding Method" Then
                        TCAAT_DisplayFldList18.Add("$RoundingMethod As [Rounding Method]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Computation Type" Then
                        TCAAT_DisplayFldList18.Add("$ComputationType As [Computation Type]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Calculation Type" Then
                        TCAAT_DisplayFldList18.Add("$CalculationType As [Calculation Type]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Pay Stat Type" Then
                        TCAAT_DisplayFldList18.Add("$PayStatType As [ Pay Stat Type]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Professional Tax Number" Then
                        TCAAT_DisplayFldList18.Add("$ProfessionalTaxNumber As [Professional Tax Number]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Opening Balance" Then
                        TCAAT_DisplayFldList18.Add("$OpeningBalance As [Opening Balance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Closing Balance" Then
                        TCAAT_DisplayFldList18.Add("$_ClosingBalance As [Closing Balance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Primary Group" Then
                        TCAAT_DisplayFldList18.Add("$_PrimaryGroup As [Primary Group]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "On Account Value" Then
                        TCAAT_DisplayFldList18.Add("$_OnAccountValue As [On Account Value]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Cah OutFlow" Then
                        TCAAT_DisplayFldList18.Add("$_CashOutFlow As [Cah OutFlow]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "This Year Balance" Then
                        TCAAT_DisplayFldList18.Add("$_ThisYearBalance As [This Year Balance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Previous Year Balance" Then
                        TCAAT_DisplayFldList18.Add("$_PrevYearBalance As [Previous Year Balance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "This Quarter Balance" Then
                        TCAAT_DisplayFldList18.Add("$_ThisQuarterBalance As [This Quarter Balance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Created On" Then
                        TCAAT_DisplayFldList18.Add("$CreatedDate As [Created On]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Created By" Then
                        TCAAT_DisplayFldList18.Add("$CreatedBy As [Created By]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Altered On" Then
                        TCAAT_DisplayFldList18.Add("$AlteredOn As [Altered On]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Altered By" Then
                        TCAAT_DisplayFldList18.Add("$AlteredBy As [Altered By]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Alias" Then
                        TCAAT_DisplayFldList18.Add("$Alias As [Alias]")
                    End If
                Next
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Payroll_Employee" Then
                ' Payroll_Employee writes to TCAAT_DisplayFldList19. PAN reads $PANNumber, Email
                ' Id reads $EmailID and Bank Account No reads $BankAccountNumber.
                For i As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    ' Load offers twenty labels, so one press of OK adds at most twenty entries to
                    ' TCAAT_DisplayFldList19. Worked example: with PAN and Name checked, the list
                    ' gains "$Name As [Name]" and then "$PANNumber As [PAN]", index 0 before index
                    ' 13.
                    If Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Name" Then
                        TCAAT_DisplayFldList19.Add("$Name As [Name]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "EmployeeDisplayName" Then
                        TCAAT_DisplayFldList19.Add("$EmpDisplayName As [EmployeeDisplayName]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Parent" Then
                        TCAAT_DisplayFldList19.Add("$Parent As [Parent]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Category" Then
                        TCAAT_DisplayFldList19.Add("$Category As [Category]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Date Of Birth" Then
                        TCAAT_DisplayFldList19.Add("$DateOfBirth As [Date Of Birth]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Date Of Join" Then
                        TCAAT_DisplayFldList19.Add("$DateOfJoin As [Date Of Join]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Deactivation Date" Then
                        TCAAT_DisplayFldList19.Add("$DeactivationDate As [Deactivation Date]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "PF Joining Date" Then
                        TCAAT_DisplayFldList19.Add("$PFJoiningDate As [PF Joining Date]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Bank Details" Then
                        TCAAT_DisplayFldList19.Add("$BankDetails As [Bank Details]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Function" Then
                        TCAAT_DisplayFldList19.Add("$Function As [Function]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Location" Then
                        TCAAT_DisplayFldList19.Add("$Location As [Location]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Designation" Then
                        TCAAT_DisplayFldList19.Add("$Designation As [Designation]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "PF Account Number" Then
                        TCAAT_DisplayFldList19.Add("$PFAccountNumber As [PF Account Number]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "PAN" Then
                        TCAAT_DisplayFldList19.Add("$PANNumber As [PAN]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Gender" Then
                        TCAAT_DisplayFldList19.Add("$Gender As [Gender]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Email Id" Then
                        TCAAT_DisplayFldList19.Add("$EmailID As [Email Id]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Bank Account No" Then
                        TCAAT_DisplayFldList19.Add("$BankAccountNumber As [Bank Account No]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Bank Branch" Then
                        TCAAT_DisplayFldList19.Add("$BankBranch As [Bank Branch]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "FPA Account No" Then
                        ' The header FPA Account No is filled from $FPFAccountNumber. The label
                        ' text and the field name differ by one letter, so match on the label when
                        ' editing.
                        TCAAT_DisplayFldList19.Add("$FPFAccountNumber As [FPA Account No]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Alias" Then
                        TCAAT_DisplayFldList19.Add("$Alias As [Alias]")
                    End If
                Next
            ElseIf GlobalVariable1.TCAAT_DisplayFlds = "Payroll_Salary" Then
                ' Payroll_Salary writes to TCAAT_DisplayFldList20, with 33 labels. Is Cost Center
                ' On reads $IsCostCentresOn and Show In Payslip reads $ShowinPayslip.
                For i As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    ' Worked example: with Created On and Name checked, "$Name As [Name]" at index
                    ' 0 is appended to TCAAT_DisplayFldList20 first, and "$CreatedOn As [Created
                    ' On]" at index 28 second.
                    If Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Name" Then
                        TCAAT_DisplayFldList20.Add("$Name As [Name]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Address" Then
                        TCAAT_DisplayFldList20.Add("$Address As [Address]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Tax Type" Then
                        TCAAT_DisplayFldList20.Add("$TaxType As [Tax Type]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Pay Type" Then
                        TCAAT_DisplayFldList20.Add("$PayType As [Pay Type]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Payslip Name" Then
                        TCAAT_DisplayFldList20.Add("$PayslipName As [Payslip Name]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Attendance Type" Then
                        TCAAT_DisplayFldList20.Add("$AttendanceType As [Attendance Type]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Leave Type" Then
                        TCAAT_DisplayFldList20.Add("$LeaveType As [Leave Type]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Calculation Period" Then
                        TCAAT_DisplayFldList20.Add("$CalculationPeriod As [Calculation Period]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Rounding Method" Then
                        TCAAT_DisplayFldList20.Add("$RoundingMethod As [Rounding Method]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Computation Type" Then
                        TCAAT_DisplayFldList20.Add("$ComputationType As [Computation Type]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Calculation Type" Then
                        TCAAT_DisplayFldList20.Add("$CalculationType As [Calculation Type]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "IT Nature" Then
                        TCAAT_DisplayFldList20.Add("$ITNature As [IT Nature]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "IT Component" Then
                        TCAAT_DisplayFldList20.Add("$ITComponent As [IT Component]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Service Category" Then
                        TCAAT_DisplayFldList20.Add("$ServiceCategory As [Service Category]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Is Cost Center On" Then
                        TCAAT_DisplayFldList20.Add("$IsCostCentresOn As [Is Cost Center On]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Show In Payslip" Then
                        TCAAT_DisplayFldList20.Add("$ShowinPayslip As [Show In Payslip]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Use For Gratuity" Then
                        TCAAT_DisplayFldList20.Add("$UseForGratuity As [Use For Gratuity]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Is TDS Projected" Then
                        TCAAT_DisplayFldList20.Add("$IsTDSProjected As [Is TDS Projected]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Calculation Basis" Then
                        TCAAT_DisplayFldList20.Add("$CalculationBasis As [Calculation Basis]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Rounding Limit" Then
                        TCAAT_DisplayFldList20.Add("$RoundingLimit As [Rounding Limit]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Opening Balance" Then
                        TCAAT_DisplayFldList20.Add("$OpeningBalance As [Opening Balance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Closing Balance" Then
                        TCAAT_DisplayFldList20.Add("$_ClosingBalance As [Closing Balance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Primary Group" Then
                        TCAAT_DisplayFldList20.Add("$_PrimaryGroup As [Primary Group]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "On Account Value" Then
                        TCAAT_DisplayFldList20.Add("$_OnAccountValue As [On Account Value]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "This Year Balance" Then
                        TCAAT_DisplayFldList20.Add("$_ThisYearBalance As [This Year Balance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Previous Year Balance" Then
                        TCAAT_DisplayFldList20.Add("$_PrevYearBalance As [Previous Year Balance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "This Quarter Balance" Then
                        TCAAT_DisplayFldList20.Add("$_ThisQuarterBalance As [This Quarter Balance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Previous Quarter Balance" Then
                        TCAAT_DisplayFldList20.Add("$_PrevQuarterBalance As [Previous Quarter Balance]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Created On" Then
                        ' Created On reads $CreatedOn in this branch, unlike the $CreatedDate read
                        ' for the same label in Comp_ProfTax and the ledger branches.
                        TCAAT_DisplayFldList20.Add("$CreatedOn As [Created On]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Created By" Then
                        TCAAT_DisplayFldList20.Add("$CreatedBy As [Created By]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Altered On" Then
                        TCAAT_DisplayFldList20.Add("$AlteredOn As [Altered On]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Altered By" Then
                        TCAAT_DisplayFldList20.Add("$AlteredBy As [Altered By]")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i).ToString = "Alias" Then
                        TCAAT_DisplayFldList20.Add("$Alias As [Alias]")
                    End If
                Next
            End If

        Catch ex As Exception
        End Try
        ' Close sits after End Try so that the dialog closes whether or not the adds above threw.
        ' On an exception, entries added before the failure stay in the list, the remaining
        ' checked items are dropped, and no message is shown. Neither button sets DialogResult. A
        ' caller can therefore tell OK from Cancel only by what was added to the list for its key.
        Me.Close()
    End Sub
    ''' <summary>
    ''' Closes without touching any shared list, so the lists keep whatever they held before the
    ''' dialog opened. The form closes the same way as on OK, with no DialogResult set.
    ''' </summary>
    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs both for a user click and for the Checked = True set by Load for the two summary keys.
    ''' What SelectAll and UnSelectAll do to the list is decided in GlobalVariable1. This handler
    ''' only picks between them based on the new state of the box.
    ''' </summary>
    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        ' Both calls receive the form's own Chk_DisplayFlds, so whatever they change is what
        ' Btn_OK_Click later reads through CheckedItems. Worked example: for Inventory_GrpSummary,
        ' Load sets Checked to True, this branch hands the four-item list to SelectAll, and OK
        ' then walks whatever CheckedItems holds.
        If Chk_SelectAll.Checked = True Then
            GlobalVariable1.SelectAll(Chk_DisplayFlds)
        Else
            GlobalVariable1.UnSelectAll(Chk_DisplayFlds)
        End If
    End Sub

End Class
