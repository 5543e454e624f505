' Builds the column choices for Frm_MappingUserSheet from the sheet column names held in
' gCFOrderFields. loadcolumndetails runs in a fixed order. It switches the pickers to an editable
' drop-down style, empties every list and puts a placeholder at the head of the lower group of
' combos. It then calls GlobalVariable1.LoadGlobalVariables and copies each column name into every
' list and into lst1. lst1 fills the form-level MySource1 collection, which all the combos share
' as their autocomplete source. Last, a series of separate keyword passes over the filled lists
' sets SelectedIndex on some combos, so a likely column is chosen before the user touches the
' form.
Imports System
Imports System.ComponentModel
Imports Microsoft.Office.Interop
Imports WINCER_TAB
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Linq
Imports System.Management
Imports WINCER_GRD
Imports WINCER_PF
Imports System.Net.Sockets
Imports System.Net.Http
Imports Microsoft.Win32.TaskScheduler

Partial Public Class Frm_MappingUserSheet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills every column picker on the mapping screen with the sheet's column names from
    ''' gCFOrderFields. It turns on typed autocomplete over the same names and pre-selects a likely
    ''' column for a handful of fields by name. Each run rebuilds the combo item lists from scratch.
    ''' </summary>
    Protected Sub loadcolumndetails()
        ' Any exception in this block is caught and dropped, so the method always goes on to clear
        ' and refill the lists. A combo after the failing assignment keeps whatever style it had
        ' before.
        Try
            ' The DropDown style must be in place before AutoCompleteSource is set to CustomSource
            ' further down. A DropDownList combo accepts only ListItems as its autocomplete source
            ' and rejects that assignment.
            Me.cb_SelectDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_VchNumber.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_VchType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_LedgerName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_DebitLedger.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_CRLedger.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_PartyLedgerName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_Debit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_Credit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_DRCRLedgerAmount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_ItemName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_UOM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_Qty.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_Rate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_Godown.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_LedgerItem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_Category.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_CostCentre.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_CCCredit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_CCDebit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_BillType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_RefName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_BWDebit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_BWCredit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_CreditPeriod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_RefNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_TransType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_BillDueDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_PartyName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_ValueDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_BuyerName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_EnteredBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_RefName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_InstNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_VoucherNarration.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_LedgerWiseNarration.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_GSTIN.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_GSTRegType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_Pan.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_VatTinNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_CSTNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_Address1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_Address2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_Address3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_Country.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_StateName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_PlaceOfSupply.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_DelRecNoteNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_DelRecDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_LRNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_TransporterNameReasonCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_DestinationBuyerDNDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_OrderNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_OrderDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_TermsOfPayment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_TermsOfDelivery.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_BatchNum.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_InvoiceNum.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_InvoiceDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
            Me.cb_B2CCustNameUnregisteredDealerDiscount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Catch ex As Exception

        End Try

        ' Clearing first stops a second call from stacking another copy of every column name onto
        ' each list. It also drops any current selection, so the matching passes below start from
        ' nothing.
        Me.cb_SelectDate.Items.Clear()
        Me.cb_VchNumber.Items.Clear()
        Me.cb_VchType.Items.Clear()
        Me.cb_LedgerName.Items.Clear()
        Me.cb_DebitLedger.Items.Clear()
        Me.cb_CRLedger.Items.Clear()
        Me.cb_PartyLedgerName.Items.Clear()
        ' chkl_OtherLedgers is cleared along with the combos. Unlike them, it gets no style change
        ' above and no placeholder or autocomplete below; it only receives the column names.
        Me.chkl_OtherLedgers.Items.Clear()
        Me.cb_Debit.Items.Clear()
        Me.cb_Credit.Items.Clear()
        Me.cb_DRCRLedgerAmount.Items.Clear()
        Me.cb_ItemName.Items.Clear()
        Me.cb_UOM.Items.Clear()
        Me.cb_Qty.Items.Clear()
        Me.cb_Rate.Items.Clear()
        Me.cb_Godown.Items.Clear()
        Me.cb_LedgerItem.Items.Clear()
        Me.cb_Category.Items.Clear()
        Me.cb_CostCentre.Items.Clear()
        Me.cb_CCCredit.Items.Clear()
        Me.cb_CCDebit.Items.Clear()
        Me.cb_BillType.Items.Clear()
        Me.cb_RefName.Items.Clear()
        Me.cb_BWDebit.Items.Clear()
        Me.cb_BWCredit.Items.Clear()
        Me.cb_CreditPeriod.Items.Clear()
        Me.cb_RefNo.Items.Clear()
        Me.cb_TransType.Items.Clear()
        Me.cb_BillDueDate.Items.Clear()
        Me.cb_PartyName.Items.Clear()
        Me.cb_ValueDate.Items.Clear()
        Me.cb_BuyerName.Items.Clear()
        Me.cb_EnteredBy.Items.Clear()
        Me.cb_RefName.Items.Clear()
        Me.cb_InstNo.Items.Clear()
        Me.cb_VoucherNarration.Items.Clear()
        Me.cb_LedgerWiseNarration.Items.Clear()
        Me.cb_GSTIN.Items.Clear()
        Me.cb_GSTRegType.Items.Clear()
        Me.cb_Pan.Items.Clear()
        Me.cb_VatTinNo.Items.Clear()
        Me.cb_CSTNo.Items.Clear()
        Me.cb_Address1.Items.Clear()
        Me.cb_Address2.Items.Clear()
        Me.cb_Address3.Items.Clear()
        Me.cb_Country.Items.Clear()
        Me.cb_StateName.Items.Clear()
        Me.cb_PlaceOfSupply.Items.Clear()
        Me.cb_DelRecNoteNo.Items.Clear()
        Me.cb_DelRecDate.Items.Clear()
        Me.cb_LRNo.Items.Clear()
        Me.cb_TransporterNameReasonCode.Items.Clear()
        Me.cb_DestinationBuyerDNDate.Items.Clear()
        Me.cb_OrderNo.Items.Clear()
        Me.cb_OrderDate.Items.Clear()
        Me.cb_TermsOfPayment.Items.Clear()
        Me.cb_TermsOfDelivery.Items.Clear()
        Me.cb_BatchNum.Items.Clear()
        Me.cb_InvoiceNum.Items.Clear()
        Me.cb_InvoiceDate.Items.Clear()
        ' These clears sit outside the Try above, so they run even if the style block failed. An
        ' exception here is not caught and ends the method before any list is refilled.
        Me.cb_B2CCustNameUnregisteredDealerDiscount.Items.Clear()

        ' Only the combos from cb_TransType down get this placeholder at index 0. In them a sheet
        ' column sits one position later than in gCFOrderFields, while in the combos above the
        ' positions match. For example, the column at gCFOrderFields(2) is item 2 of cb_VchNumber
        ' but item 3 of cb_GSTIN. Any code that turns a SelectedIndex back into a column has to
        ' allow for this offset.
        Me.cb_TransType.Items.Add("------Please Select Column------")
        ' Items.Add only appends and does not select. These combos still show an empty box with
        ' SelectedIndex -1 until the user or a keyword pass picks an item.
        Me.cb_BillDueDate.Items.Add("------Please Select Column------")
        Me.cb_PartyName.Items.Add("------Please Select Column------")
        Me.cb_ValueDate.Items.Add("------Please Select Column------")
        Me.cb_BuyerName.Items.Add("------Please Select Column------")
        Me.cb_EnteredBy.Items.Add("------Please Select Column------")
        Me.cb_RefNo.Items.Add("------Please Select Column------")
        ' cb_RefName is in the placeholder group, so the "ref" search further down starts at the
        ' placeholder. The placeholder text contains no "ref", so a hit is always a real column,
        ' one past its gCFOrderFields index.
        Me.cb_RefName.Items.Add("------Please Select Column------")
        Me.cb_InstNo.Items.Add("------Please Select Column------")
        Me.cb_VoucherNarration.Items.Add("------Please Select Column------")
        Me.cb_LedgerWiseNarration.Items.Add("------Please Select Column------")
        Me.cb_GSTIN.Items.Add("------Please Select Column------")
        Me.cb_GSTRegType.Items.Add("------Please Select Column------")
        Me.cb_Pan.Items.Add("------Please Select Column------")
        Me.cb_VatTinNo.Items.Add("------Please Select Column------")
        Me.cb_CSTNo.Items.Add("------Please Select Column------")
        Me.cb_Address1.Items.Add("------Please Select Column------")
        Me.cb_Address2.Items.Add("------Please Select Column------")
        Me.cb_Address3.Items.Add("------Please Select Column------")
        Me.cb_Country.Items.Add("------Please Select Column------")
        Me.cb_StateName.Items.Add("------Please Select Column------")
        Me.cb_PlaceOfSupply.Items.Add("------Please Select Column------")
        Me.cb_DelRecNoteNo.Items.Add("------Please Select Column------")
        Me.cb_DelRecDate.Items.Add("------Please Select Column------")
        Me.cb_LRNo.Items.Add("------Please Select Column------")
        Me.cb_TransporterNameReasonCode.Items.Add("------Please Select Column------")
        Me.cb_DestinationBuyerDNDate.Items.Add("------Please Select Column------")
        Me.cb_OrderNo.Items.Add("------Please Select Column------")
        Me.cb_OrderDate.Items.Add("------Please Select Column------")
        Me.cb_TermsOfPayment.Items.Add("------Please Select Column------")
        Me.cb_TermsOfDelivery.Items.Add("------Please Select Column------")
        Me.cb_BatchNum.Items.Add("------Please Select Column------")
        Me.cb_InvoiceNum.Items.Add("------Please Select Column------")
        Me.cb_InvoiceDate.Items.Add("------Please Select Column------")
        ' lst1 receives only column names in this method, so the placeholder never appears as an
        ' autocomplete suggestion and can be reached only by opening the drop-down list.
        Me.cb_B2CCustNameUnregisteredDealerDiscount.Items.Add("------Please Select Column------")

        ' This call runs after the placeholders are in place and before the loop that reads
        ' gCFOrderFields. It sits in no Try, so an exception from it ends loadcolumndetails with
        ' every list holding at most its placeholder.
        GlobalVariable1.LoadGlobalVariables()

        ' Every picker receives the same names in the same order as gCFOrderFields. The matching
        ' passes below rely on that order, because the first hit wins.
        For l1 As Integer = 0 To gCFOrderFields.Count - 1
            ' Every list shows each name with "#" turned into ".", so a column stored as "Inv#No"
            ' is offered as "Inv.No". Any comparison of a chosen name against gCFOrderFields has
            ' to apply the same replacement.
            Me.cb_SelectDate.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            ' If gCFOrderFields is empty, the loop body never runs. The first group of combos and
            ' the checked list stay empty, the placeholder group holds only the placeholder, lst1
            ' gains nothing, and no keyword pass can match.
            Me.cb_VchNumber.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_VchType.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_LedgerName.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_DebitLedger.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_CRLedger.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_PartyLedgerName.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            ' The checked list gets every column but no placeholder, so its item indexes line up
            ' with gCFOrderFields.
            Me.chkl_OtherLedgers.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            ' With gCFOrderFields holding Date, Vch#No, Particulars and Amount, each combo without
            ' a placeholder ends with Date, Vch.No, Particulars and Amount at indexes 0 to 3. That
            ' is the example traced in the passes below.
            Me.cb_ItemName.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_UOM.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_Qty.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_LedgerItem.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_Godown.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_Category.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_CostCentre.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_BillType.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            ' cb_RefName already holds the placeholder, so the name added here lands at index l1 +
            ' 1, even though it is added among combos whose indexes equal l1.
            Me.cb_RefName.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            ' cb_CreditPeriod has no placeholder, so its item index for this column is l1 itself.
            Me.cb_CreditPeriod.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_Debit.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_Credit.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_DRCRLedgerAmount.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_CCCredit.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_CCDebit.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_BWDebit.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_BWCredit.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_Rate.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            ' Each line calls ToString on the same element. If that element is Nothing, the first
            ' call throws, and because this loop is in no Try the method stops before the
            ' autocomplete and keyword steps run.
            Me.cb_TransType.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_BillDueDate.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_PartyName.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_ValueDate.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_BuyerName.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_EnteredBy.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_RefNo.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_InstNo.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_VoucherNarration.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_LedgerWiseNarration.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_GSTIN.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_GSTRegType.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_Pan.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_VatTinNo.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_CSTNo.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_Address1.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_Address2.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_Address3.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_Country.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_StateName.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_PlaceOfSupply.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_DelRecNoteNo.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_DelRecDate.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_LRNo.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_TransporterNameReasonCode.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_DestinationBuyerDNDate.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_OrderNo.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_OrderDate.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_TermsOfPayment.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_TermsOfDelivery.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_BatchNum.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_InvoiceNum.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_InvoiceDate.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
            Me.cb_B2CCustNameUnregisteredDealerDiscount.Items.Add(gCFOrderFields(l1).ToString.Replace("#", "."))

            ' lst1 collects the same converted names to fill the shared autocomplete source below.
            lst1.Add(gCFOrderFields(l1).ToString.Replace("#", "."))
        Next


        ' Everything up to the matching loops sits in one Try. If an assignment throws, every
        ' combo after it is left without autocomplete, while the item lists filled above stay as
        ' they are.
        Try
            ' The one MySource1 instance is assigned to every combo below, so all of them offer
            ' the same suggestions. Anything added to MySource1 later shows up in every combo.
            MySource1.AddRange(lst1.ToArray)

            ' Nothing in this method empties lst1 or MySource1, so the AddRange above appends the
            ' current names after whatever the two collections already held.
            cb_SelectDate.AutoCompleteCustomSource = MySource1
            ' SuggestAppend both drops down a suggestion list and completes the typed text inline,
            ' using only the names in MySource1.
            cb_SelectDate.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            ' Autocomplete only suggests. With the DropDown style the user can still type text
            ' that matches no column, so code reading these combos cannot assume that Text is one
            ' of the listed names.
            cb_SelectDate.AutoCompleteSource = AutoCompleteSource.CustomSource

            ' Each combo below repeats the same three assignments. A new picker needs all three,
            ' with the custom source assigned before AutoCompleteSource is switched to
            ' CustomSource, as here.
            cb_VchNumber.AutoCompleteCustomSource = MySource1
            cb_VchNumber.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_VchNumber.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_VchType.AutoCompleteCustomSource = MySource1
            cb_VchType.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_VchType.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_LedgerName.AutoCompleteCustomSource = MySource1
            cb_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_DebitLedger.AutoCompleteCustomSource = MySource1
            cb_DebitLedger.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_DebitLedger.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_CRLedger.AutoCompleteCustomSource = MySource1
            cb_CRLedger.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CRLedger.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_PartyLedgerName.AutoCompleteCustomSource = MySource1
            cb_PartyLedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_PartyLedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_ItemName.AutoCompleteCustomSource = MySource1
            cb_ItemName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_ItemName.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_UOM.AutoCompleteCustomSource = MySource1
            cb_UOM.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_UOM.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_Qty.AutoCompleteCustomSource = MySource1
            cb_Qty.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_Qty.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_LedgerItem.AutoCompleteCustomSource = MySource1
            cb_LedgerItem.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_LedgerItem.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_Godown.AutoCompleteCustomSource = MySource1
            cb_Godown.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_Godown.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_Category.AutoCompleteCustomSource = MySource1
            cb_Category.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_Category.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_CostCentre.AutoCompleteCustomSource = MySource1
            cb_CostCentre.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CostCentre.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_BillType.AutoCompleteCustomSource = MySource1
            cb_BillType.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_BillType.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_RefName.AutoCompleteCustomSource = MySource1
            cb_RefName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_RefName.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_CreditPeriod.AutoCompleteCustomSource = MySource1
            cb_CreditPeriod.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CreditPeriod.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_Debit.AutoCompleteCustomSource = MySource1
            cb_Debit.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_Debit.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_Credit.AutoCompleteCustomSource = MySource1
            cb_Credit.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_Credit.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_DRCRLedgerAmount.AutoCompleteCustomSource = MySource1
            cb_DRCRLedgerAmount.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_DRCRLedgerAmount.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_CCCredit.AutoCompleteCustomSource = MySource1
            cb_CCCredit.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CCCredit.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_CCDebit.AutoCompleteCustomSource = MySource1
            cb_CCDebit.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CCDebit.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_BWDebit.AutoCompleteCustomSource = MySource1
            cb_BWDebit.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_BWDebit.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_BWCredit.AutoCompleteCustomSource = MySource1
            cb_BWCredit.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_BWCredit.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_Rate.AutoCompleteCustomSource = MySource1
            cb_Rate.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_Rate.AutoCompleteSource = AutoCompleteSource.CustomSource

            ' From cb_TransType on, the item lists start with the placeholder, but the suggestions
            ' still come from the same MySource1. Typed completion therefore offers exactly the
            ' names shown in the first group.
            cb_TransType.AutoCompleteCustomSource = MySource1
            cb_TransType.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_TransType.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_BillDueDate.AutoCompleteCustomSource = MySource1
            cb_BillDueDate.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_BillDueDate.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_PartyName.AutoCompleteCustomSource = MySource1
            cb_PartyName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_PartyName.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_ValueDate.AutoCompleteCustomSource = MySource1
            cb_ValueDate.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_ValueDate.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_BuyerName.AutoCompleteCustomSource = MySource1
            cb_BuyerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_BuyerName.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_EnteredBy.AutoCompleteCustomSource = MySource1
            cb_EnteredBy.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_EnteredBy.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_RefNo.AutoCompleteCustomSource = MySource1
            cb_RefNo.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_RefNo.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_InstNo.AutoCompleteCustomSource = MySource1
            cb_InstNo.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_InstNo.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_VoucherNarration.AutoCompleteCustomSource = MySource1
            cb_VoucherNarration.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_VoucherNarration.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_LedgerWiseNarration.AutoCompleteCustomSource = MySource1
            cb_LedgerWiseNarration.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_LedgerWiseNarration.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_GSTIN.AutoCompleteCustomSource = MySource1
            cb_GSTIN.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_GSTIN.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_GSTRegType.AutoCompleteCustomSource = MySource1
            cb_GSTRegType.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_GSTRegType.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_Pan.AutoCompleteCustomSource = MySource1
            cb_Pan.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_Pan.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_VatTinNo.AutoCompleteCustomSource = MySource1
            cb_VatTinNo.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_VatTinNo.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_CSTNo.AutoCompleteCustomSource = MySource1
            cb_CSTNo.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CSTNo.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_Address1.AutoCompleteCustomSource = MySource1
            cb_Address1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_Address1.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_Address2.AutoCompleteCustomSource = MySource1
            cb_Address2.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_Address2.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_Address3.AutoCompleteCustomSource = MySource1
            cb_Address3.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_Address3.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_Country.AutoCompleteCustomSource = MySource1
            cb_Country.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_Country.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_StateName.AutoCompleteCustomSource = MySource1
            cb_StateName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_StateName.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_PlaceOfSupply.AutoCompleteCustomSource = MySource1
            cb_PlaceOfSupply.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_PlaceOfSupply.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_DelRecNoteNo.AutoCompleteCustomSource = MySource1
            cb_DelRecNoteNo.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_DelRecNoteNo.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_DelRecDate.AutoCompleteCustomSource = MySource1
            cb_DelRecDate.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_DelRecDate.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_LRNo.AutoCompleteCustomSource = MySource1
            cb_LRNo.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_LRNo.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_TransporterNameReasonCode.AutoCompleteCustomSource = MySource1
            cb_TransporterNameReasonCode.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_TransporterNameReasonCode.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_DestinationBuyerDNDate.AutoCompleteCustomSource = MySource1
            cb_DestinationBuyerDNDate.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_DestinationBuyerDNDate.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_OrderNo.AutoCompleteCustomSource = MySource1
            cb_OrderNo.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_OrderNo.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_OrderDate.AutoCompleteCustomSource = MySource1
            cb_OrderDate.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_OrderDate.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_TermsOfPayment.AutoCompleteCustomSource = MySource1
            cb_TermsOfPayment.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_TermsOfPayment.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_TermsOfDelivery.AutoCompleteCustomSource = MySource1
            cb_TermsOfDelivery.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_TermsOfDelivery.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_BatchNum.AutoCompleteCustomSource = MySource1
            cb_BatchNum.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_BatchNum.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_InvoiceNum.AutoCompleteCustomSource = MySource1
            cb_InvoiceNum.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_InvoiceNum.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_InvoiceDate.AutoCompleteCustomSource = MySource1
            cb_InvoiceDate.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_InvoiceDate.AutoCompleteSource = AutoCompleteSource.CustomSource

            ' An exception earlier in this Try leaves this combo and any before it in the list
            ' without autocomplete. The keyword passes below still run, because each sits in its
            ' own Try block.
            cb_B2CCustNameUnregisteredDealerDiscount.AutoCompleteCustomSource = MySource1
            cb_B2CCustNameUnregisteredDealerDiscount.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_B2CCustNameUnregisteredDealerDiscount.AutoCompleteSource = AutoCompleteSource.CustomSource

        Catch ex As Exception

        End Try

        ' tmpstr is shared by all the passes below. Each pass and each iteration resets it before
        ' use, so no text carries over from one field to the next.
        Dim tmpstr As String = ""
        Try
            ' Each matching pass lowercases both the item text and the keyword, takes the first
            ' column in sheet order whose name contains the keyword, and stops there. If nothing
            ' matches, the combo keeps the empty selection left by Items.Clear. Each field has its
            ' own Try, so a failure in one pass does not stop the next. Combos not listed in these
            ' passes start with no selection.
            For inGrid As Integer = 0 To cb_SelectDate.Items.Count - 1
                tmpstr = ""
                ' Lowercasing is needed because String.Contains compares case-sensitively. In the
                ' example, item 0 becomes "date" and matches at once, so SelectedIndex becomes 0
                ' and the loop ends.
                tmpstr = LCase(cb_SelectDate.Items.Item(inGrid).ToString)
                ' Any header containing "date" qualifies. If "Due Date" comes before "Voucher
                ' Date" in the sheet, the due-date column is picked.
                If tmpstr.Contains(LCase("Date")) Then
                    ' Setting SelectedIndex raises the combo's SelectedIndexChanged event. Any
                    ' handler attached to this or any other preselected combo therefore runs now,
                    ' while loadcolumndetails is still filling the form.
                    cb_SelectDate.SelectedIndex = inGrid
                    Exit For
                End If
            Next

        Catch ex As Exception

        End Try

        tmpstr = ""
        Try
            For inGrid As Integer = 0 To cb_VchNumber.Items.Count - 1
                tmpstr = ""
                ' This combo has no placeholder, so its item index equals the gCFOrderFields
                ' index. In the example, "date" contains none of the terms, while "vch.no"
                ' contains "no", so index 1 is chosen.
                tmpstr = LCase(cb_VchNumber.Items.Item(inGrid).ToString)
                ' The first column containing any of these terms wins, not the one with the most
                ' specific term. "no" is the loosest test and also matches headers such as "Notes"
                ' or "Nominal". Any header containing "invoice number" also contains "number", so
                ' the first term never decides on its own.
                If tmpstr.Contains(LCase("Invoice Number")) Or tmpstr.Contains(LCase("Number")) Or tmpstr.Contains(LCase("TransId")) Or tmpstr.Contains(LCase("Trans Id")) Or tmpstr.Contains(LCase("No")) Then
                    ' Or evaluates all five Contains tests even after one succeeds. The outcome
                    ' matches OrElse because Contains changes nothing.
                    cb_VchNumber.SelectedIndex = inGrid
                    Exit For
                End If
            Next

        Catch ex As Exception

        End Try

        tmpstr = ""
        Try
            For inGrid As Integer = 0 To cb_LedgerName.Items.Count - 1
                tmpstr = ""
                ' In the example, "particulars" at index 2 is the first hit, so
                ' cb_LedgerName.SelectedIndex becomes 2.
                tmpstr = LCase(cb_LedgerName.Items.Item(inGrid).ToString)
                ' "particular" also matches the plural header "Particulars".
                If tmpstr.Contains(LCase("Particular")) Then
                    cb_LedgerName.SelectedIndex = inGrid
                    Exit For
                End If
            Next

        Catch ex As Exception

        End Try

        tmpstr = ""
        Try
            ' The passes can run in any order relative to one another, because each one reads and
            ' sets only its own combo.
            For inGrid As Integer = 0 To cb_VchType.Items.Count - 1
                tmpstr = ""
                tmpstr = LCase(cb_VchType.Items.Item(inGrid).ToString)
                ' "type" alone already covers every longer term in this test. Any column whose
                ' name contains "type", such as "Bill Type", can therefore be taken as the voucher
                ' type if it comes first in the sheet.
                If tmpstr.Contains(LCase("Type")) Or tmpstr.Contains(LCase("Invoice Type")) Or tmpstr.Contains(LCase("InvoiceType")) Or tmpstr.Contains(LCase("Voucher Type")) Or tmpstr.Contains(LCase("Vch Type")) Or tmpstr.Contains(LCase("VchType")) Then
                    ' With columns Date, Voucher Type and Amount, "voucher type" at index 1 is the
                    ' first item containing "type", so index 1 is selected.
                    cb_VchType.SelectedIndex = inGrid
                    Exit For
                End If
            Next

        Catch ex As Exception

        End Try

        tmpstr = ""
        Try
            ' The passes are independent, so one column can be chosen by several combos. A header
            ' "Item Rate" is picked here through "item" and again by cb_Rate through "rate".
            For inGrid As Integer = 0 To cb_ItemName.Items.Count - 1
                tmpstr = ""
                tmpstr = LCase(cb_ItemName.Items.Item(inGrid).ToString)
                ' Any name containing "item" qualifies, so an "Item Code" column placed before
                ' "Item Name" is the one chosen.
                If tmpstr.Contains(LCase("Item")) Then
                    cb_ItemName.SelectedIndex = inGrid
                    Exit For
                End If
            Next

        Catch ex As Exception

        End Try

        tmpstr = ""
        Try
            ' With columns Item, Qty, Rate and Amount, "qty" at index 1 is chosen. A header
            ' "Quantity (Qty)" satisfies both tests and is taken by the first check.
            For inGrid As Integer = 0 To cb_Qty.Items.Count - 1
                tmpstr = ""
                tmpstr = LCase(cb_Qty.Items.Item(inGrid).ToString)
                ' Both the full word and the short form are accepted, and the first column with
                ' either wins.
                If tmpstr.Contains(LCase("Quantity")) Or tmpstr.Contains(LCase("Qty")) Then
                    cb_Qty.SelectedIndex = inGrid
                    Exit For
                End If
            Next

        Catch ex As Exception

        End Try

        tmpstr = ""
        Try
            ' The test runs on the lowercased text, so "UOM", "UoM" and "uom" all match. A header
            ' "UOM Code" also qualifies, since only containment is checked.
            For inGrid As Integer = 0 To cb_UOM.Items.Count - 1
                tmpstr = ""
                tmpstr = LCase(cb_UOM.Items.Item(inGrid).ToString)
                ' Only the abbreviation is checked, so a header spelled out as "Unit" is left
                ' unselected.
                If tmpstr.Contains(LCase("UOM")) Then
                    cb_UOM.SelectedIndex = inGrid
                    Exit For
                End If
            Next

        Catch ex As Exception

        End Try

        tmpstr = ""
        Try
            ' The earlier "#" to "." replacement does not hide a match. A stored header "Rate#1"
            ' is tested as "rate.1" and still contains "rate".
            For inGrid As Integer = 0 To cb_Rate.Items.Count - 1
                tmpstr = ""
                tmpstr = LCase(cb_Rate.Items.Item(inGrid).ToString)
                ' "rate" also appears inside longer words such as "Corporate", so such a column
                ' earlier in the sheet would be chosen.
                If tmpstr.Contains(LCase("Rate")) Then
                    cb_Rate.SelectedIndex = inGrid
                    Exit For
                End If
            Next

        Catch ex As Exception

        End Try

        tmpstr = ""
        Try
            For inGrid As Integer = 0 To cb_LedgerItem.Items.Count - 1
                tmpstr = ""
                tmpstr = LCase(cb_LedgerItem.Items.Item(inGrid).ToString)
            Next

        Catch ex As Exception

        End Try

        tmpstr = ""
        ' Only this one keyword is tried, so an abbreviated header such as "Cat" is not matched.
        ' Any longer name containing "category" is matched.
        Try
            For inGrid As Integer = 0 To cb_Category.Items.Count - 1
                tmpstr = ""
                tmpstr = LCase(cb_Category.Items.Item(inGrid).ToString)
                If tmpstr.Contains(LCase("Category")) Then
                    cb_Category.SelectedIndex = inGrid
                    Exit For
                End If
            Next

        Catch ex As Exception

        End Try

        tmpstr = ""
        Try
            ' The keyword alone decides. A "Profit Centre" column placed before "Cost Centre" in
            ' the sheet is the one selected here.
            For inGrid As Integer = 0 To cb_CostCentre.Items.Count - 1
                tmpstr = ""
                tmpstr = LCase(cb_CostCentre.Items.Item(inGrid).ToString)
                ' Only the spelling "centre" is checked, so a "Cost Center" header is not matched.
                If tmpstr.Contains(LCase("Centre")) Then
                    cb_CostCentre.SelectedIndex = inGrid
                    Exit For
                End If
            Next

        Catch ex As Exception

        End Try

        tmpstr = ""
        Try
            ' With columns Date, Bill Type and Amount, index 1 is selected. The same column is
            ' also taken by cb_VchType through "type" unless another column containing "type"
            ' comes earlier.
            For inGrid As Integer = 0 To cb_BillType.Items.Count - 1
                tmpstr = ""
                tmpstr = LCase(cb_BillType.Items.Item(inGrid).ToString)
                ' The space is part of the test, so a header written "BillType" is not matched.
                If tmpstr.Contains(LCase("Bill Type")) Then
                    cb_BillType.SelectedIndex = inGrid
                    Exit For
                End If
            Next

        Catch ex As Exception

        End Try

        tmpstr = ""
        Try
            ' With columns Date, Ref No and Amount, this combo holds the placeholder plus three
            ' names. "ref no" therefore matches at index 2, although it is gCFOrderFields(1).
            For inGrid As Integer = 0 To cb_RefName.Items.Count - 1
                tmpstr = ""
                tmpstr = LCase(cb_RefName.Items.Item(inGrid).ToString)
                ' "ref" matches "Ref No" and "Reference" as well as "Ref Name". cb_RefName can
                ' therefore land on a reference-number column if that one comes first in the
                ' sheet.
                If tmpstr.Contains(LCase("Ref")) Then
                    cb_RefName.SelectedIndex = inGrid
                    Exit For
                End If
            Next

        Catch ex As Exception

        End Try

        tmpstr = ""
        Try
            ' With columns Party, Credit Period and Amount, "credit period" matches at index 1,
            ' which is also its gCFOrderFields index because this combo has no placeholder.
            For inGrid As Integer = 0 To cb_CreditPeriod.Items.Count - 1
                tmpstr = ""
                tmpstr = LCase(cb_CreditPeriod.Items.Item(inGrid).ToString)
                ' Any column containing "period" qualifies, whatever its first word.
                If tmpstr.Contains(LCase("Period")) Then
                    cb_CreditPeriod.SelectedIndex = inGrid
                    Exit For
                End If
            Next

        Catch ex As Exception

        End Try

    End Sub

End Class
