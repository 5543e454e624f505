' Fills the column pickers on the receipt-and-payment conversion form with the worksheet's
' headings and guesses a sensible default column for some of them. Loadcolumndetails clears every
' picker and the shared datatab, calls GlobalVariable1.LoadGlobalVariables, and then walks
' GlobalVariable1.gCFOrderFields. For each heading it adds a display name to the pickers, to lst1
' and as a datatab column, and records repeated headings in the GlobalVariable1 duplicate lists.
' If any heading repeats, it sets Duplicate_ColumnAvailable_Rct and stops early. Otherwise it
' attaches one shared autocomplete list to every picker and preselects columns by case-insensitive
' keyword matching.
Imports System.Data.OleDb
Imports System.Diagnostics.Eventing
Imports System.Security.Cryptography
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports System.Data.SqlClient
Imports WINCER_PF
Partial Public Class Frm_ConvertRcptAndPymtData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds all picker lists from the current heading list, so it has to run again whenever the
    ''' headings change. The steps run in a fixed order: clear, load globals, fill, check for
    ''' repeats, add autocomplete, then preselect. The preselection loops depend on each picker
    ''' having its placeholder at index 0 and the headings after it in file order.
    ''' </summary>
    Protected Sub Loadcolumndetails()
        Try
            ' DropDown makes each picker editable, so the user can type a heading name; the
            ' autocomplete set up further down only has typed text to work on in this style. Any
            ' exception in this block is swallowed, and the pickers keep whatever style they had.
            cb_SelectDate.DropDownStyle = ComboBoxStyle.DropDown
            cb_VchNumber.DropDownStyle = ComboBoxStyle.DropDown
            cb_SplitVchTypeCol.DropDownStyle = ComboBoxStyle.DropDown
            cb_CrPartyName.DropDownStyle = ComboBoxStyle.DropDown
            cb_Amt1.DropDownStyle = ComboBoxStyle.DropDown
            cb_Amt2.DropDownStyle = ComboBoxStyle.DropDown
            cb_BankName.DropDownStyle = ComboBoxStyle.DropDown
            cb_Narration.DropDownStyle = ComboBoxStyle.DropDown
            Cbo_LedgerWiseNarration.DropDownStyle = ComboBoxStyle.DropDown
            cb_TransType.DropDownStyle = ComboBoxStyle.DropDown
            cb_PartyName.DropDownStyle = ComboBoxStyle.DropDown
            cb_BuyerName.DropDownStyle = ComboBoxStyle.DropDown
            cb_ValueDate.DropDownStyle = ComboBoxStyle.DropDown
            Cbo_InstrumentDate.DropDownStyle = ComboBoxStyle.DropDown
            cb_SalesRefNo.DropDownStyle = ComboBoxStyle.DropDown
            cb_EnteredBy.DropDownStyle = ComboBoxStyle.DropDown
            cb_InstNo.DropDownStyle = ComboBoxStyle.DropDown
            cb_BillDueDate.DropDownStyle = ComboBoxStyle.DropDown
            cb_GSTIN.DropDownStyle = ComboBoxStyle.DropDown
            cb_GSTRegType.DropDownStyle = ComboBoxStyle.DropDown
            cb_Pan.DropDownStyle = ComboBoxStyle.DropDown
            cb_VatTinNo.DropDownStyle = ComboBoxStyle.DropDown
            cb_CSTNo.DropDownStyle = ComboBoxStyle.DropDown
            cb_Address1.DropDownStyle = ComboBoxStyle.DropDown
            cb_StateName.DropDownStyle = ComboBoxStyle.DropDown
            cb_Country.DropDownStyle = ComboBoxStyle.DropDown
            cb_PlaceOfSupply.DropDownStyle = ComboBoxStyle.DropDown
            cb_Category.DropDownStyle = ComboBoxStyle.DropDown
            cb_CostCentre.DropDownStyle = ComboBoxStyle.DropDown
            cb_CCDebit.DropDownStyle = ComboBoxStyle.DropDown
            cb_CCCredit.DropDownStyle = ComboBoxStyle.DropDown
            cb_BillType.DropDownStyle = ComboBoxStyle.DropDown

            cb_RefName.DropDownStyle = ComboBoxStyle.DropDown
            cb_CreditPeriod.DropDownStyle = ComboBoxStyle.DropDown
            cb_BWDebit.DropDownStyle = ComboBoxStyle.DropDown
            cb_BWCredit.DropDownStyle = ComboBoxStyle.DropDown
        Catch ex As Exception

        End Try

        ' Without clearing, a second load would add the new headings after the old ones. This also
        ' leaves no item selected, which the bank-name fallback check relies on later.
        cb_SelectDate.Items.Clear()
        cb_VchNumber.Items.Clear()
        cb_SplitVchTypeCol.Items.Clear()
        cb_CrPartyName.Items.Clear()
        cb_Amt1.Items.Clear()
        cb_Amt2.Items.Clear()
        cb_BankName.Items.Clear()
        cb_Narration.Items.Clear()
        Cbo_LedgerWiseNarration.Items.Clear()
        cb_TransType.Items.Clear()
        cb_PartyName.Items.Clear()
        cb_BuyerName.Items.Clear()
        cb_ValueDate.Items.Clear()
        Cbo_InstrumentDate.Items.Clear()
        cb_SalesRefNo.Items.Clear()
        cb_EnteredBy.Items.Clear()
        cb_InstNo.Items.Clear()
        cb_BillDueDate.Items.Clear()
        cb_GSTIN.Items.Clear()
        cb_GSTRegType.Items.Clear()
        cb_Pan.Items.Clear()
        cb_VatTinNo.Items.Clear()
        cb_CSTNo.Items.Clear()
        cb_Address1.Items.Clear()
        cb_StateName.Items.Clear()
        cb_Country.Items.Clear()
        cb_PlaceOfSupply.Items.Clear()
        cb_Category.Items.Clear()
        cb_CostCentre.Items.Clear()
        cb_CCDebit.Items.Clear()
        cb_CCCredit.Items.Clear()
        cb_BillType.Items.Clear()
        cb_RefName.Items.Clear()
        cb_CreditPeriod.Items.Clear()
        cb_BWDebit.Items.Clear()
        cb_BWCredit.Items.Clear()

        ' The columns are rebuilt below with one column per distinct display name. The rows are
        ' dropped as well, since they belonged to the old column layout.
        datatab.Columns.Clear()
        datatab.Rows.Clear()

        ' The message stays up while the globals load. Both the early exit for repeated headings
        ' and the normal end call EndPrb.
        WINCER_PF.processThread.Show("Reading Worksheet...Please wait")
        'Load Global Variables and Total Ary Count
        Call GlobalVariable1.LoadGlobalVariables()

        ' The placeholder takes index 0, so the heading at position n in gCFOrderFields is at
        ' index n + 1 in every picker except cb_SelectDate. That picker only receives the headings
        ' that pass its date filter.
        cb_SelectDate.Items.Add("----Select the column----")
        cb_VchNumber.Items.Add("----Select the column----")
        cb_SplitVchTypeCol.Items.Add("----Select the column----")
        cb_CrPartyName.Items.Add("----Select the column----")
        cb_Amt1.Items.Add("----Select the column----")
        cb_Amt2.Items.Add("----Select the column----")
        cb_BankName.Items.Add("----Select the column----")
        cb_TransType.Items.Add("----Select the column----")
        cb_PartyName.Items.Add("----Select the column----")
        cb_BuyerName.Items.Add("----Select the column----")
        cb_ValueDate.Items.Add("----Select the column----")
        Cbo_InstrumentDate.Items.Add("----Select the column----")
        cb_SalesRefNo.Items.Add("----Select the column----")
        cb_EnteredBy.Items.Add("----Select the column----")
        cb_InstNo.Items.Add("----Select the column----")
        cb_BillDueDate.Items.Add("----Select the column----")
        cb_GSTIN.Items.Add("----Select the column----")
        cb_GSTRegType.Items.Add("----Select the column----")
        cb_Pan.Items.Add("----Select the column----")
        cb_VatTinNo.Items.Add("----Select the column----")
        cb_CSTNo.Items.Add("----Select the column----")
        cb_Address1.Items.Add("----Select the column----")
        cb_StateName.Items.Add("----Select the column----")
        cb_Country.Items.Add("----Select the column----")
        cb_PlaceOfSupply.Items.Add("----Select the column----")
        cb_Category.Items.Add("----Select the column----")
        cb_CostCentre.Items.Add("----Select the column----")
        cb_CCDebit.Items.Add("----Select the column----")
        cb_CCCredit.Items.Add("----Select the column----")
        cb_BillType.Items.Add("----Select the column----")
        cb_RefName.Items.Add("----Select the column----")
        cb_CreditPeriod.Items.Add("----Select the column----")
        cb_BWDebit.Items.Add("----Select the column----")
        cb_BWCredit.Items.Add("----Select the column----")
        ' The two narration pickers use a different placeholder text that contains the word
        ' "narration". The narration preselection loop has to skip it explicitly.
        cb_Narration.Items.Add("-----Select Narration Column-----")
        Cbo_LedgerWiseNarration.Items.Add("-----Select Narration Column-----")

        'Names in Duplicate Ary
        GlobalVariable1.Ary_DuplicateColumnAvailable_Rct.Clear()
        ' Ary_DuplicateColumnAvailable_Rct works as the set of names seen so far. The other two
        ' lists hold the repeats and their positions. All three are emptied so that one file's
        ' repeats never carry into the next load.
        GlobalVariable1.Ary_ListOfDuplicateColumns_Rct.Clear()
        GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Rct.Clear()

        'Load all Column Names to Each Combo box
        For n As Integer = 0 To GlobalVariable1.gCFOrderFields.Count - 1
            'Checking if any Duplicate Columns are available in the File
            Try
                ' The comparison uses the raw field name, before "#" is replaced. For example,
                ' headings A, B, A leave the seen set as A, B. The repeat list then gets "A", and
                ' the position list gets 3.
                If (GlobalVariable1.Ary_DuplicateColumnAvailable_Rct.Contains(GlobalVariable1.gCFOrderFields(n).ToString)) Then
                    'Yes Contains
                    GlobalVariable1.Ary_ListOfDuplicateColumns_Rct.Add(GlobalVariable1.gCFOrderFields(n).ToString)
                    ' n + 1 records the heading's 1-based position in gCFOrderFields, not its
                    ' index in a picker.
                    GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Rct.Add(n + 1)
                Else
                    'No Does not contain
                    GlobalVariable1.Ary_DuplicateColumnAvailable_Rct.Add(GlobalVariable1.gCFOrderFields(n).ToString)
                End If
            Catch ex As Exception

            End Try

            ' Only headings that gCFDate contains are offered for the date column. Both checks use
            ' the raw name, but the item added is the display form with "#" turned into ".".
            If (GlobalVariable1.gCFDate.Contains(GlobalVariable1.gCFOrderFields(n).ToString)) Then cb_SelectDate.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))

            ' All other pickers, including both cost-centre pickers and the bill-wise debit and
            ' credit pickers, receive every heading. The display name is the field name with each
            ' "#" replaced by "."; for example, "Amt#1" is shown as "Amt.1".
            cb_VchNumber.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_SplitVchTypeCol.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_CrPartyName.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_BankName.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_Narration.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            Cbo_LedgerWiseNarration.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_TransType.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_PartyName.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_BuyerName.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_ValueDate.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            Cbo_InstrumentDate.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_SalesRefNo.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_EnteredBy.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_InstNo.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_BillDueDate.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_GSTIN.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_GSTRegType.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_Pan.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_VatTinNo.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_CSTNo.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_Address1.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_StateName.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_Country.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_PlaceOfSupply.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_Category.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_CostCentre.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_BillType.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_RefName.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_CreditPeriod.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_Amt1.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_Amt2.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_BWDebit.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_BWCredit.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_CCDebit.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            cb_CCCredit.Items.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))

            ' lst1 gathers the display names, which are later copied into the shared autocomplete
            ' collection.
            lst1.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))

            Try
                ' A second heading with the same display name makes Columns.Add throw, and the
                ' empty Catch skips it. So datatab holds at most one column per name even when the
                ' file repeats a heading.
                datatab.Columns.Add(GlobalVariable1.gCFOrderFields(n).ToString.Replace("#", "."))
            Catch ex As Exception
            End Try
        Next

        'Checking if there are any duplicate columns
        Try
            ' With no repeats, nothing happens here and the method goes on to autocomplete and
            ' preselection.
            If (GlobalVariable1.Ary_ListOfDuplicateColumns_Rct.Count = 0) Then
            Else
                ' This method only ever sets the flag to "Yes". It never assigns it any other
                ' value, so its starting value must come from elsewhere.
                GlobalVariable1.Duplicate_ColumnAvailable_Rct = "Yes"

                ' This Return skips autocomplete and every preselection, so with any repeated
                ' heading the pickers keep only their lists with nothing preselected.
                GlobalVariable1.EndPrb()
                Return
            End If
        Catch ex As Exception

        End Try

        Try
            ' One AutoCompleteStringCollection is shared by every picker, so all of them suggest
            ' the same full list of display names. If AddRange throws, the empty Catch skips the
            ' rest of the autocomplete setup for every picker.
            MySource1.AddRange(lst1.ToArray())

            ' SuggestAppend shows matching names and completes the typed text inline, using only
            ' MySource1. Because the source is the full heading list, typing "Amo" into the date
            ' picker can suggest "Amount", even though that heading is not among the date picker's
            ' items.
            cb_SelectDate.AutoCompleteCustomSource = MySource1
            cb_SelectDate.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_SelectDate.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_VchNumber.AutoCompleteCustomSource = MySource1
            cb_VchNumber.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_VchNumber.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_SplitVchTypeCol.AutoCompleteCustomSource = MySource1
            cb_SplitVchTypeCol.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_SplitVchTypeCol.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_CrPartyName.AutoCompleteCustomSource = MySource1
            cb_CrPartyName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CrPartyName.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_BankName.AutoCompleteCustomSource = MySource1
            cb_BankName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_BankName.AutoCompleteSource = AutoCompleteSource.CustomSource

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

            Cbo_InstrumentDate.AutoCompleteCustomSource = MySource1
            Cbo_InstrumentDate.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            Cbo_InstrumentDate.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_BuyerName.AutoCompleteCustomSource = MySource1
            cb_BuyerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_BuyerName.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_EnteredBy.AutoCompleteCustomSource = MySource1
            cb_EnteredBy.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_EnteredBy.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_Narration.AutoCompleteCustomSource = MySource1
            cb_Narration.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_Narration.AutoCompleteSource = AutoCompleteSource.CustomSource

            Cbo_LedgerWiseNarration.AutoCompleteCustomSource = MySource1
            Cbo_LedgerWiseNarration.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            Cbo_LedgerWiseNarration.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_InstNo.AutoCompleteCustomSource = MySource1
            cb_InstNo.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_InstNo.AutoCompleteSource = AutoCompleteSource.CustomSource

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

            cb_Country.AutoCompleteCustomSource = MySource1
            cb_Country.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_Country.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_StateName.AutoCompleteCustomSource = MySource1
            cb_StateName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_StateName.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_PlaceOfSupply.AutoCompleteCustomSource = MySource1
            cb_PlaceOfSupply.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_PlaceOfSupply.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_SalesRefNo.AutoCompleteCustomSource = MySource1
            cb_SalesRefNo.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_SalesRefNo.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_Amt2.AutoCompleteCustomSource = MySource1
            cb_Amt2.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_Amt2.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_Amt1.AutoCompleteCustomSource = MySource1
            cb_Amt1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_Amt1.AutoCompleteSource = AutoCompleteSource.CustomSource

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
        Catch ex As Exception

        End Try

        '-----------<Select Date column as default>------------------
        Try
            ' Each preselection loop compares lowercased text on both sides, so matching ignores
            ' case and looks for a substring anywhere. The first matching item in heading order
            ' wins. For example, a date heading "Updated On" matches because "updated" contains
            ' "date".
            For n As Integer = 0 To cb_SelectDate.Items.Count - 1 '+++++Repeat for number of records
                Dim strLcase As String = ""
                strLcase = LCase(cb_SelectDate.Items.Item(n).ToString)
                If strLcase.Contains(LCase("Date")) Then '                       ||++++Changed on 31.10.2022
                    cb_SelectDate.SelectedIndex = n
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

        Try
            For n As Integer = 0 To cb_VchNumber.Items.Count - 1 '+++++Repeat for number of records
                Dim strLcase As String = ""
                strLcase = LCase(cb_VchNumber.Items.Item(n).ToString)
                ' Any heading containing "number", "transid", "trans id" or just "no" matches
                ' here. For example, with headings Date, Party Notes, Voucher No, the picker stops
                ' at "Party Notes", because "notes" contains "no".
                If strLcase.Contains(LCase("Invoice Number")) Or strLcase.Contains(LCase("Number")) Or strLcase.Contains(LCase("TransId")) Or strLcase.Contains(LCase("Trans Id")) Or strLcase.Contains(LCase("No")) Then '                       ||++++Changed on 31.10.2022
                    cb_VchNumber.SelectedIndex = n
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

        Try 'Voucher Type DropDown
            For n As Integer = 0 To cb_SplitVchTypeCol.Items.Count - 1 '+++++Repeat for number of records
                Dim strLcase As String = ""
                strLcase = LCase(cb_SplitVchTypeCol.Items.Item(n).ToString)
                ' Any heading containing "type" matches, which already includes every
                ' "invoicetype" heading. The first one in file order is taken.
                If strLcase.Contains(LCase("Type")) Or strLcase.Contains(LCase("InvoiceType")) Then '                       ||++++Changed on 31.10.2022
                    cb_SplitVchTypeCol.SelectedIndex = n
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

        Try 'Bank Name
            For n As Integer = 0 To cb_BankName.Items.Count - 1 '+++++Repeat for number of records
                Dim strLcase As String = ""
                strLcase = LCase(cb_BankName.Items.Item(n).ToString)
                ' A bank-name heading is looked for first. Only when none exists does the first
                ' heading containing "name" get chosen, in the loop below.
                If strLcase.Contains(LCase("Bank Name")) Or strLcase.Contains(LCase("BankName")) Then '                       ||++++Changed on 31.10.2022
                    cb_BankName.SelectedIndex = n
                    Exit For
                End If
            Next
            ' SelectedIndex is still -1 here only when the bank-name loop found nothing, because
            ' the Clear above left no selection. Only then does the broader "name" rule run.
            If cb_BankName.SelectedIndex = -1 Then
                For n As Integer = 0 To cb_BankName.Items.Count - 1
                    If LCase(cb_BankName.Items.Item(n).ToString).Contains(LCase("Name")) Then
                        cb_BankName.SelectedIndex = n
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception

        End Try

        Try 'Cr Party Name
            ' The test for "name" is made on each heading together with the recipient-name tests,
            ' so order decides. With headings Date, Bank Name, Recipient Name, this picker takes
            ' "Bank Name", because that heading comes first and contains "name".
            For n As Integer = 0 To cb_CrPartyName.Items.Count - 1 '+++++Repeat for number of records
                Dim strLcase As String = ""
                strLcase = LCase(cb_CrPartyName.Items.Item(n).ToString)
                ' This stops at the first heading containing "name", which can be the column the
                ' bank picker falls back to when no bank-name heading exists.
                If strLcase.Contains(LCase("Recipient Name")) Or strLcase.Contains(LCase("RecipientName")) Or strLcase.Contains(LCase("Name")) Then '                       ||++++Changed on 31.10.2022
                    cb_CrPartyName.SelectedIndex = n
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

        Try 'Amount1
            For n As Integer = 0 To cb_Amt1.Items.Count - 1 '+++++Repeat for number of records
                Dim strLcase As String = ""
                strLcase = LCase(cb_Amt1.Items.Item(n).ToString)
                ' The first heading containing any of these words is taken, so a "Sub Total"
                ' heading placed before "Amount" wins. cb_Amt2 gets no preselection anywhere in
                ' this method.
                If strLcase.Contains(LCase("Invoice Value")) Or strLcase.Contains(LCase("InvoiceValue")) Or strLcase.Contains(LCase("Total")) Or strLcase.Contains(LCase("Amount")) Then '                       ||++++Changed on 31.10.2022
                    cb_Amt1.SelectedIndex = n
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

        Try 'Narration
            For n As Integer = 0 To cb_Narration.Items.Count - 1 '+++++Repeat for number of records
                Dim strLcase As String = ""
                strLcase = LCase(cb_Narration.Items.Item(n).ToString)
                ' The narration placeholder text contains "narration" and sits at index 0. Without
                ' this skip, the placeholder itself would always be selected.
                If strLcase = LCase("-----Select Narration Column-----") Then Continue For
                If strLcase.Contains(LCase("Narration")) Then '                       ||++++Changed on 31.10.2022
                    cb_Narration.SelectedIndex = n
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

        Try 'Ledger Wise Narration
            For n As Integer = 0 To Cbo_LedgerWiseNarration.Items.Count - 1 '+++++Repeat for number of records
                Dim strLcase As String = ""
                strLcase = LCase(Cbo_LedgerWiseNarration.Items.Item(n).ToString)
                ' Both sides are lowercased, so the first two tests match the same headings. The
                ' third test adds the spaced form "ledger wise".
                If strLcase.Contains(LCase("LedgerWise")) Then '                       ||++++Changed on 31.10.2022
                    Cbo_LedgerWiseNarration.SelectedIndex = n
                    Exit For
                ElseIf strLcase.Contains(LCase("Ledgerwise")) Then '                       ||++++Changed on 31.10.2022
                    Cbo_LedgerWiseNarration.SelectedIndex = n
                    Exit For
                ElseIf strLcase.Contains(LCase("Ledger wise")) Then '                       ||++++Changed on 31.10.2022
                    Cbo_LedgerWiseNarration.SelectedIndex = n
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

        ' Only eight pickers are ever preselected: date, voucher number, voucher type, bank name,
        ' credit party name, first amount, narration and ledger-wise narration. Nothing selects an
        ' item in any of the other pickers here.
        Call GlobalVariable1.EndPrb()
    End Sub

End Class
