' Rebuilds the form's column-mapping combo boxes from the ordered field list gCFOrderFields, then
' picks a default column for several of them. The method clears every combo and the shared table
' datatab, calls LoadGlobalVariables, and fills each combo with a placeholder followed by field
' names. The date combo takes only fields accepted by gCFDate, and seven amount combos take only
' fields accepted by gCFNum. Repeated field names are recorded, and if any exist the method sets a
' flag and stops before autocomplete and default selection. Otherwise it attaches one shared
' autocomplete source, runs keyword searches to preselect likely columns, and finally calls
' LoadGSTSalesDetails and GetcolumnForMultipleEntry.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports System.Math

Imports System.Security.Cryptography
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Net.NetworkInformation
Imports System.IO.IsolatedStorage
Partial Public Class Frm_SalesData
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Calling this again discards any mapping the user had picked, because every combo is cleared
    ''' and refilled. Most stages sit in their own Try with an empty Catch, so a failure in one
    ''' stage is swallowed and later stages still run. The Items.Clear calls, the placeholder Adds,
    ''' LoadGlobalVariables and most of the per-field Adds are outside any Try, so an exception
    ''' there leaves the method.
    ''' </summary>
    Protected Sub loadcolumndetails()

        ' DropDown style lets the user type into each combo instead of only picking from the list,
        ' and the custom autocomplete set up further down offers suggestions for that typed text.
        ' These assignments do not touch the items, so repeating them on each reload has no
        ' further effect after the first call.
        Try
            cb_Narration.DropDownStyle = ComboBoxStyle.DropDown
            Cbo_LedgerWiseNarration.DropDownStyle = ComboBoxStyle.DropDown
            cb_SelectDate.DropDownStyle = ComboBoxStyle.DropDown
            cb_VchNumber.DropDownStyle = ComboBoxStyle.DropDown
            cb_VchType.DropDownStyle = ComboBoxStyle.DropDown
            cb_LedgerName.DropDownStyle = ComboBoxStyle.DropDown
            cb_CrAmt.DropDownStyle = ComboBoxStyle.DropDown
            cb_IGSTAmt.DropDownStyle = ComboBoxStyle.DropDown


            cb_SGSTAmt.DropDownStyle = ComboBoxStyle.DropDown
            cb_discountAmt.DropDownStyle = ComboBoxStyle.DropDown
            cb_roundoffAmt.DropDownStyle = ComboBoxStyle.DropDown
            cb_CGSTAmt.DropDownStyle = ComboBoxStyle.DropDown
            cb_CessAmt.DropDownStyle = ComboBoxStyle.DropDown
            ' The combos ending in 2 get the same style as the others, but unlike their unsuffixed
            ' counterparts they later receive every field rather than only those accepted by
            ' gCFNum.
            cb_GSTSalesAmt2.DropDownStyle = ComboBoxStyle.DropDown
            cb_IGSTAmt2.DropDownStyle = ComboBoxStyle.DropDown
            cb_SGSTAmt2.DropDownStyle = ComboBoxStyle.DropDown
            cb_CGSTAmt2.DropDownStyle = ComboBoxStyle.DropDown
            cb_CessAmt2.DropDownStyle = ComboBoxStyle.DropDown
            cb_ColumnToSegragateCGSTSGST.DropDownStyle = ComboBoxStyle.DropDown
            cb_ColumnToSegragateIGST.DropDownStyle = ComboBoxStyle.DropDown
            cb_Category.DropDownStyle = ComboBoxStyle.DropDown
            cb_CostCentre.DropDownStyle = ComboBoxStyle.DropDown
            cb_CCCredit.DropDownStyle = ComboBoxStyle.DropDown
            cb_CCDebit.DropDownStyle = ComboBoxStyle.DropDown
            cb_BillType.DropDownStyle = ComboBoxStyle.DropDown
            cb_RefName.DropDownStyle = ComboBoxStyle.DropDown
            cb_BWDebit.DropDownStyle = ComboBoxStyle.DropDown
            cb_BWCredit.DropDownStyle = ComboBoxStyle.DropDown
            cb_CreditPeriod.DropDownStyle = ComboBoxStyle.DropDown
            cb_SalesRefNo.DropDownStyle = ComboBoxStyle.DropDown
            cb_TransType.DropDownStyle = ComboBoxStyle.DropDown
            cb_BillDueDate.DropDownStyle = ComboBoxStyle.DropDown
            cb_PartyName.DropDownStyle = ComboBoxStyle.DropDown
            cb_ValueDate.DropDownStyle = ComboBoxStyle.DropDown
            cb_BuyerName.DropDownStyle = ComboBoxStyle.DropDown
            cb_EnteredBy.DropDownStyle = ComboBoxStyle.DropDown
            cb_InstNo.DropDownStyle = ComboBoxStyle.DropDown
            cb_GSTIN.DropDownStyle = ComboBoxStyle.DropDown


            cb_GSTRegType.DropDownStyle = ComboBoxStyle.DropDown
            cb_Pan.DropDownStyle = ComboBoxStyle.DropDown
            cb_VatTinNo.DropDownStyle = ComboBoxStyle.DropDown
            cb_CSTNo.DropDownStyle = ComboBoxStyle.DropDown
            cb_Address1.DropDownStyle = ComboBoxStyle.DropDown
            cb_Country.DropDownStyle = ComboBoxStyle.DropDown
            cb_StateName.DropDownStyle = ComboBoxStyle.DropDown
            cb_PlaceOfSupply.DropDownStyle = ComboBoxStyle.DropDown
            cb_GSTSales.DropDownStyle = ComboBoxStyle.DropDown

            cb_IGSTLedger.DropDownStyle = ComboBoxStyle.DropDown
            cb_CGSTLedger.DropDownStyle = ComboBoxStyle.DropDown
            cb_SGSTLedger.DropDownStyle = ComboBoxStyle.DropDown
            cb_CessLedger.DropDownStyle = ComboBoxStyle.DropDown
            cb_discountLedger.DropDownStyle = ComboBoxStyle.DropDown
            cb_roundoffLedger.DropDownStyle = ComboBoxStyle.DropDown
            cb_ItemName.DropDownStyle = ComboBoxStyle.DropDown
            cb_Qty.DropDownStyle = ComboBoxStyle.DropDown
            cb_Rate.DropDownStyle = ComboBoxStyle.DropDown
            cb_LedgerItem.DropDownStyle = ComboBoxStyle.DropDown
            cb_UOM.DropDownStyle = ComboBoxStyle.DropDown
            cb_Godown.DropDownStyle = ComboBoxStyle.DropDown
        Catch ex As Exception

        End Try
        ' Items.Clear drops the previous placeholder and field names and resets each combo's
        ' selection. The Add calls below therefore start from an empty list, and the placeholder
        ' always lands at index 0.
        cb_Narration.Items.Clear()
        Cbo_LedgerWiseNarration.Items.Clear()
        cb_SelectDate.Items.Clear()
        cb_VchNumber.Items.Clear()
        cb_VchType.Items.Clear()
        cb_LedgerName.Items.Clear()
        cb_CrAmt.Items.Clear()
        cb_IGSTAmt.Items.Clear()
        cb_SGSTAmt.Items.Clear()
        cb_discountAmt.Items.Clear()
        cb_roundoffAmt.Items.Clear()
        cb_CGSTAmt.Items.Clear()
        cb_CessAmt.Items.Clear()
        cb_GSTSalesAmt2.Items.Clear()
        cb_IGSTAmt2.Items.Clear()
        cb_SGSTAmt2.Items.Clear()
        cb_CGSTAmt2.Items.Clear()
        cb_CessAmt2.Items.Clear()
        cb_ColumnToSegragateCGSTSGST.Items.Clear()
        cb_ColumnToSegragateIGST.Items.Clear()
        cb_Category.Items.Clear()
        cb_CostCentre.Items.Clear()
        cb_CCCredit.Items.Clear()
        cb_CCDebit.Items.Clear()
        cb_BillType.Items.Clear()
        cb_RefName.Items.Clear()
        cb_BWDebit.Items.Clear()
        cb_BWCredit.Items.Clear()
        cb_CreditPeriod.Items.Clear()
        cb_SalesRefNo.Items.Clear()
        cb_TransType.Items.Clear()
        cb_BillDueDate.Items.Clear()
        cb_PartyName.Items.Clear()
        cb_ValueDate.Items.Clear()
        cb_BuyerName.Items.Clear()
        cb_EnteredBy.Items.Clear()
        cb_InstNo.Items.Clear()
        cb_GSTIN.Items.Clear()


        cb_GSTRegType.Items.Clear()
        cb_Pan.Items.Clear()
        cb_VatTinNo.Items.Clear()
        cb_CSTNo.Items.Clear()
        cb_Address1.Items.Clear()
        cb_Country.Items.Clear()
        cb_StateName.Items.Clear()
        cb_PlaceOfSupply.Items.Clear()
        cb_GSTSales.Items.Clear()

        cb_IGSTLedger.Items.Clear()
        cb_CGSTLedger.Items.Clear()
        cb_SGSTLedger.Items.Clear()
        cb_CessLedger.Items.Clear()
        cb_discountLedger.Items.Clear()
        cb_roundoffLedger.Items.Clear()
        cb_ItemName.Items.Clear()
        cb_Qty.Items.Clear()
        cb_Rate.Items.Clear()
        cb_LedgerItem.Items.Clear()
        cb_UOM.Items.Clear()
        cb_Godown.Items.Clear()

        ' Both the schema and the data of datatab are emptied. The loop below re-adds one column
        ' per distinct display name but adds no rows, so after this method datatab is an empty
        ' table shaped like the current field list.
        datatab.Columns.Clear()
        datatab.Rows.Clear()

        ' Runs after the clearing and before anything reads gCFOrderFields, gCFDate or gCFNum, so
        ' any state it prepares is in place when the loop below uses those lists.
        LoadGlobalVariables()

        ' Every combo gets the same placeholder as item 0, so a real column always sits at index 1
        ' or higher and index 0 is never a column. None of the keyword searches further down match
        ' this text, because it holds none of their lowercase keywords.
        cb_Narration.Items.Add("----Select the column----")
        Cbo_LedgerWiseNarration.Items.Add("----Select the column----")
        cb_SelectDate.Items.Add("----Select the column----")
        cb_VchNumber.Items.Add("----Select the column----")
        cb_VchType.Items.Add("----Select the column----")
        cb_LedgerName.Items.Add("----Select the column----")
        cb_CrAmt.Items.Add("----Select the column----")
        cb_IGSTAmt.Items.Add("----Select the column----")
        cb_SGSTAmt.Items.Add("----Select the column----")
        cb_discountAmt.Items.Add("----Select the column----")
        cb_roundoffAmt.Items.Add("----Select the column----")
        cb_CGSTAmt.Items.Add("----Select the column----")
        cb_CessAmt.Items.Add("----Select the column----")
        cb_GSTSalesAmt2.Items.Add("----Select the column----")
        cb_IGSTAmt2.Items.Add("----Select the column----")
        cb_SGSTAmt2.Items.Add("----Select the column----")
        cb_CGSTAmt2.Items.Add("----Select the column----")
        cb_CessAmt2.Items.Add("----Select the column----")
        cb_ColumnToSegragateCGSTSGST.Items.Add("----Select the column----")
        cb_ColumnToSegragateIGST.Items.Add("----Select the column----")
        cb_Category.Items.Add("----Select the column----")
        cb_CostCentre.Items.Add("----Select the column----")
        cb_CCCredit.Items.Add("----Select the column----")
        cb_CCDebit.Items.Add("----Select the column----")
        cb_BillType.Items.Add("----Select the column----")
        cb_RefName.Items.Add("----Select the column----")
        cb_BWDebit.Items.Add("----Select the column----")
        cb_BWCredit.Items.Add("----Select the column----")
        cb_CreditPeriod.Items.Add("----Select the column----")
        cb_SalesRefNo.Items.Add("----Select the column----")
        cb_TransType.Items.Add("----Select the column----")
        cb_BillDueDate.Items.Add("----Select the column----")
        cb_PartyName.Items.Add("----Select the column----")
        cb_ValueDate.Items.Add("----Select the column----")
        cb_BuyerName.Items.Add("----Select the column----")
        cb_EnteredBy.Items.Add("----Select the column----")
        cb_InstNo.Items.Add("----Select the column----")
        cb_GSTIN.Items.Add("----Select the column----")


        cb_GSTRegType.Items.Add("----Select the column----")
        cb_Pan.Items.Add("----Select the column----")
        cb_VatTinNo.Items.Add("----Select the column----")
        cb_CSTNo.Items.Add("----Select the column----")
        cb_Address1.Items.Add("----Select the column----")
        cb_Country.Items.Add("----Select the column----")
        cb_StateName.Items.Add("----Select the column----")
        cb_PlaceOfSupply.Items.Add("----Select the column----")
        cb_GSTSales.Items.Add("----Select the column----")

        cb_IGSTLedger.Items.Add("----Select the column----")
        cb_CGSTLedger.Items.Add("----Select the column----")
        cb_SGSTLedger.Items.Add("----Select the column----")
        cb_CessLedger.Items.Add("----Select the column----")
        cb_discountLedger.Items.Add("----Select the column----")
        cb_roundoffLedger.Items.Add("----Select the column----")
        cb_ItemName.Items.Add("----Select the column----")
        cb_Qty.Items.Add("----Select the column----")
        cb_Rate.Items.Add("----Select the column----")
        cb_LedgerItem.Items.Add("----Select the column----")
        cb_UOM.Items.Add("----Select the column----")
        cb_Godown.Items.Add("----Select the column----")
        ' The three duplicate lists and lst1 are emptied here. Without this, names from a previous
        ' load could be mistaken for repeats or leak into the autocomplete list built from lst1.
        Ary_DuplicateColumnAvailable.Clear()
        Ary_ListOfDuplicateColumns.Clear()
        Ary_ListOfDuplicateColumnsNo.Clear()
        lst1.Clear()


        ' A single pass does all the per-field work. It first does duplicate bookkeeping on the
        ' raw name, then adds the display name, with each '#' turned into '.', to the combos, to
        ' lst1 and to datatab. Combo item order follows gCFOrderFields, shifted by one for the
        ' placeholder. For example, the field at i = 4 is item 5 in any combo that accepts every
        ' field.
        For i = 0 To gCFOrderFields.Count - 1
            ' Only the duplicate bookkeeping is inside this Try. If it fails, the empty Catch
            ' swallows the error and the same field is still added to the combos below.
            Try


                ' The raw name is compared, before the '#' to '.' replacement, against the names
                ' already seen. For fields A, B, A, C, B, the seen list ends as A, B, C;
                ' Ary_ListOfDuplicateColumns holds A, B; and Ary_ListOfDuplicateColumnsNo holds 3,
                ' 5.
                If Ary_DuplicateColumnAvailable.Contains(gCFOrderFields(i).ToString) Then

                    Ary_ListOfDuplicateColumns.Add(gCFOrderFields(i).ToString)
                    ' The stored number is the 1-based position i + 1, not the loop index. A name
                    ' that appears three times contributes two entries here, one for each repeat
                    ' after the first.
                    Ary_ListOfDuplicateColumnsNo.Add(i + 1)

                Else
                    ' Only first occurrences land here, so this list ends up holding each distinct
                    ' raw name once, in first-seen order.
                    Ary_DuplicateColumnAvailable.Add(gCFOrderFields(i).ToString)


                End If

            Catch ex As Exception

            End Try

            ' The date combo only offers fields for which gCFDate.Contains returns True on the raw
            ' name. It can therefore be shorter than the other combos, and its item indexes do not
            ' line up with field positions.
            If gCFDate.Contains(gCFOrderFields(i).ToString) Then
                ' Display names replace every '#' with '.', so a raw name "Amt#GST" is listed as
                ' "Amt.GST". The same replaced text goes into every combo, lst1 and datatab.
                cb_SelectDate.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            End If
            ' From here the combos take every field with no filter, so for each of them item n + 1
            ' is field n.
            cb_VchNumber.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_VchType.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_LedgerName.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))


            cb_ColumnToSegragateCGSTSGST.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_ColumnToSegragateIGST.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_Category.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_CostCentre.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))

            cb_BillType.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_RefName.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))

            cb_CreditPeriod.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_TransType.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_BillDueDate.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_PartyName.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))

            cb_ValueDate.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_BuyerName.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_EnteredBy.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_SalesRefNo.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_InstNo.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_GSTIN.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))


            cb_GSTRegType.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_Pan.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_VatTinNo.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_CSTNo.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_Address1.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_Country.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_StateName.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_PlaceOfSupply.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))


            cb_ItemName.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_Qty.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_Rate.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_UOM.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_LedgerItem.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_Godown.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))

            ' The GST sales combo and the six ledger combos that follow take every field, unlike
            ' the matching amount combos, which are filtered.
            cb_GSTSales.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))

            cb_IGSTLedger.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_CGSTLedger.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_SGSTLedger.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_CessLedger.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_discountLedger.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_roundoffLedger.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            ' Seven amount combos (CrAmt, IGSTAmt, CGSTAmt, SGSTAmt, CessAmt, discountAmt,
            ' roundoffAmt) receive a field only when gCFNum.Contains accepts its raw name. The
            ' preselection searches on these combos can therefore only land on such fields.
            If gCFNum.Contains(gCFOrderFields(i).ToString) Then
                cb_CrAmt.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
                cb_IGSTAmt.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
                cb_CGSTAmt.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
                cb_SGSTAmt.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
                cb_CessAmt.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
                cb_discountAmt.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
                cb_roundoffAmt.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            End If

            ' The five combos ending in 2 get every field without the gCFNum filter, so the same
            ' keyword search can pick a different column here than in the unsuffixed combo. Take
            ' fields "IGST Rate" (not accepted by gCFNum) and "IGST Amount" (accepted), in that
            ' order. cb_IGSTAmt selects "IGST Amount", while cb_IGSTAmt2 selects "IGST Rate"
            ' because it comes first.
            cb_GSTSalesAmt2.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_IGSTAmt2.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_SGSTAmt2.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_CGSTAmt2.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_CessAmt2.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            ' The cost-centre, BW and both narration combos are likewise unfiltered and list every
            ' field in order.
            cb_CCCredit.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_CCDebit.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_BWDebit.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_BWCredit.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_Narration.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            Cbo_LedgerWiseNarration.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))

            ' lst1 collects every display name in field order, including repeats. It becomes the
            ' autocomplete list after the loop.
            lst1.Add(gCFOrderFields(i).ToString.Replace("#", "."))

            ' Adding a column whose name already exists in datatab throws, and the empty Catch
            ' swallows that. Repeated names therefore yield a single column. This includes two raw
            ' names that only become equal after the '#' replacement, such as "Rate#1" and
            ' "Rate.1"; these are not counted as duplicates above.
            Try

                datatab.Columns.Add(gCFOrderFields(i).ToString.Replace("#", "."))

            Catch ex As Exception

            End Try
        Next

        Try

            ' This check comes only after the loop, so datatab, lst1 and every combo list are
            ' fully built even when duplicates exist.
            If Ary_ListOfDuplicateColumns.Count = 0 Then

            Else
                ' The flag is set only in this branch. This method never assigns it any other
                ' value, so a reload with no duplicates leaves whatever value it already held.
                Duplicate_ColumnAvailable = "Yes"
                ' Leaving here skips autocomplete, every keyword preselection, LoadGSTSalesDetails
                ' and GetcolumnForMultipleEntry. The combos keep their items but have no selection
                ' made by this method.
                Exit Sub

            End If
        Catch ex As Exception

        End Try
        ' All autocomplete wiring shares this one Try. If any assignment throws, the remaining
        ' combos keep their previous autocomplete settings and the method still goes on to
        ' preselection.
        Try
            ' MySource1 is the one collection object assigned to every combo below, so all of them
            ' suggest the same names. Clearing it first keeps names from an earlier load out of
            ' the suggestions.
            MySource1.Clear()
            MySource1.AddRange(lst1.ToArray)
            ' The suggestions come from lst1, which holds every display name. Even the date and
            ' amount combos, whose item lists are filtered, are offered all column names while
            ' typing. The placeholder is not in lst1, so it is never suggested.
            cb_SelectDate.AutoCompleteCustomSource = MySource1
            ' SuggestAppend both shows a dropdown of matching names and completes the typed text
            ' inline. CustomSource makes the combo draw those names from MySource1 rather than
            ' from its own items.
            cb_SelectDate.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_SelectDate.AutoCompleteSource = AutoCompleteSource.CustomSource

            MySource1.AddRange(lst1.ToArray)
            cb_Narration.AutoCompleteCustomSource = MySource1
            cb_Narration.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_Narration.AutoCompleteSource = AutoCompleteSource.CustomSource

            Cbo_LedgerWiseNarration.AutoCompleteCustomSource = MySource1
            Cbo_LedgerWiseNarration.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            Cbo_LedgerWiseNarration.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_VchNumber.AutoCompleteCustomSource = MySource1
            cb_VchNumber.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_VchNumber.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_VchType.AutoCompleteCustomSource = MySource1
            cb_VchType.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_VchType.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_LedgerName.AutoCompleteCustomSource = MySource1
            cb_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_ColumnToSegragateCGSTSGST.AutoCompleteCustomSource = MySource1
            cb_ColumnToSegragateCGSTSGST.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_ColumnToSegragateCGSTSGST.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_ColumnToSegragateIGST.AutoCompleteCustomSource = MySource1
            cb_ColumnToSegragateIGST.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_ColumnToSegragateIGST.AutoCompleteSource = AutoCompleteSource.CustomSource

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
            cb_BuyerName.AutoCompleteCustomSource = MySource1
            cb_BuyerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_BuyerName.AutoCompleteSource = AutoCompleteSource.CustomSource
            cb_EnteredBy.AutoCompleteCustomSource = MySource1
            cb_EnteredBy.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_EnteredBy.AutoCompleteSource = AutoCompleteSource.CustomSource
            cb_SalesRefNo.AutoCompleteCustomSource = MySource1
            cb_SalesRefNo.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_SalesRefNo.AutoCompleteSource = AutoCompleteSource.CustomSource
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
            cb_ItemName.AutoCompleteCustomSource = MySource1
            cb_ItemName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_ItemName.AutoCompleteSource = AutoCompleteSource.CustomSource
            cb_Qty.AutoCompleteCustomSource = MySource1
            cb_Qty.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_Qty.AutoCompleteSource = AutoCompleteSource.CustomSource
            cb_Rate.AutoCompleteCustomSource = MySource1
            cb_Rate.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_Rate.AutoCompleteSource = AutoCompleteSource.CustomSource
            cb_UOM.AutoCompleteCustomSource = MySource1
            cb_UOM.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_UOM.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_Godown.AutoCompleteCustomSource = MySource1
            cb_Godown.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_Godown.AutoCompleteSource = AutoCompleteSource.CustomSource


            cb_GSTSales.AutoCompleteCustomSource = MySource1
            cb_GSTSales.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_GSTSales.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_IGSTLedger.AutoCompleteCustomSource = MySource1
            cb_IGSTLedger.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_IGSTLedger.AutoCompleteSource = AutoCompleteSource.CustomSource
            cb_CGSTLedger.AutoCompleteCustomSource = MySource1
            cb_CGSTLedger.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CGSTLedger.AutoCompleteSource = AutoCompleteSource.CustomSource
            cb_SGSTLedger.AutoCompleteCustomSource = MySource1
            cb_SGSTLedger.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_SGSTLedger.AutoCompleteSource = AutoCompleteSource.CustomSource
            cb_CessLedger.AutoCompleteCustomSource = MySource1
            cb_CessLedger.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CessLedger.AutoCompleteSource = AutoCompleteSource.CustomSource
            cb_discountLedger.AutoCompleteCustomSource = MySource1
            cb_discountLedger.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_discountLedger.AutoCompleteSource = AutoCompleteSource.CustomSource
            cb_roundoffLedger.AutoCompleteCustomSource = MySource1
            cb_roundoffLedger.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_roundoffLedger.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_CrAmt.AutoCompleteCustomSource = MySource1
            cb_CrAmt.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CrAmt.AutoCompleteSource = AutoCompleteSource.CustomSource

            cb_IGSTAmt.AutoCompleteCustomSource = MySource1
            cb_IGSTAmt.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_IGSTAmt.AutoCompleteSource = AutoCompleteSource.CustomSource
            cb_SGSTAmt.AutoCompleteCustomSource = MySource1
            cb_SGSTAmt.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_SGSTAmt.AutoCompleteSource = AutoCompleteSource.CustomSource
            cb_discountAmt.AutoCompleteCustomSource = MySource1
            cb_discountAmt.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_discountAmt.AutoCompleteSource = AutoCompleteSource.CustomSource
            cb_roundoffAmt.AutoCompleteCustomSource = MySource1
            cb_roundoffAmt.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_roundoffAmt.AutoCompleteSource = AutoCompleteSource.CustomSource
            cb_CGSTAmt.AutoCompleteCustomSource = MySource1
            cb_CGSTAmt.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CGSTAmt.AutoCompleteSource = AutoCompleteSource.CustomSource
            cb_CessAmt.AutoCompleteCustomSource = MySource1
            cb_CessAmt.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CessAmt.AutoCompleteSource = AutoCompleteSource.CustomSource
            cb_GSTSalesAmt2.AutoCompleteCustomSource = MySource1
            cb_GSTSalesAmt2.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_GSTSalesAmt2.AutoCompleteSource = AutoCompleteSource.CustomSource
            cb_IGSTAmt2.AutoCompleteCustomSource = MySource1
            cb_IGSTAmt2.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_IGSTAmt2.AutoCompleteSource = AutoCompleteSource.CustomSource
            cb_SGSTAmt2.AutoCompleteCustomSource = MySource1
            cb_SGSTAmt2.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_SGSTAmt2.AutoCompleteSource = AutoCompleteSource.CustomSource
            cb_CGSTAmt2.AutoCompleteCustomSource = MySource1
            cb_CGSTAmt2.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CGSTAmt2.AutoCompleteSource = AutoCompleteSource.CustomSource
            cb_CessAmt2.AutoCompleteCustomSource = MySource1
            cb_CessAmt2.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CessAmt2.AutoCompleteSource = AutoCompleteSource.CustomSource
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

        ' Each preselection block below scans its combo from index 0 and lowercases the item text
        ' with LCase, so matching ignores case. It selects the first item that contains a keyword,
        ' and Exit For stops there, so when several columns qualify the earliest in field order
        ' wins. If nothing matches, the block leaves the selection as it is.
        Dim sSearchString = ""
        Try
            ' Only date-accepted fields are items here, so the first such field whose name
            ' contains "date" is chosen. With date fields "Invoice Dt" and "Due Date", the search
            ' picks "Due Date", because "Invoice Dt" lacks the keyword.
            For n = 0 To cb_SelectDate.Items.Count - 1
                sSearchString = ""

                sSearchString = LCase(cb_SelectDate.Items(n).ToString)


                'This section is in charge of finding the Text that you want.


                If sSearchString.Contains(LCase("Date")) Then
                    'Set the combo box to the following item
                    'Specify the position of the combo box item you want.
                    cb_SelectDate.SelectedIndex = n


                    'Exits the for loop since it already found the Text.
                    Exit For
                End If
            Next n
        Catch ex As Exception

        End Try
        Dim sSearchString1 = ""
        Try
            ' The keyword list includes the bare "no", which matches any name containing those two
            ' letters, such as "Notes" or "Invoice No". Because the first match wins, fields
            ' "Party", "Notes", "Invoice Number" give item 2, "Notes", rather than item 3. VB's Or
            ' does not short-circuit, so every Contains is evaluated even after one succeeds.
            For n = 0 To cb_VchNumber.Items.Count - 1
                sSearchString1 = ""

                sSearchString1 = LCase(cb_VchNumber.Items(n).ToString)


                'This section is in charge of finding the Text that you want.


                If sSearchString1.Contains(LCase("Invoice Number")) Or sSearchString1.Contains(LCase("Number")) Or sSearchString1.Contains(LCase("TransId")) Or sSearchString1.Contains(LCase("Trans Id")) Or sSearchString1.Contains(LCase("No")) Then
                    'Set the combo box to the following item
                    'Specify the position of the combo box item you want.
                    cb_VchNumber.SelectedIndex = n


                    'Exits the for loop since it already found the Text.
                    Exit For
                End If
            Next n
        Catch ex As Exception

        End Try

        Dim sSearchString2 = ""
        Try
            ' A name matches only if it contains "invoice type", "invoicetype", "voucher type",
            ' "vch type" or "vchtype". A name like "Voucher_Type" or "Vch-Type" matches none of
            ' them and leaves the combo unselected.
            For n = 0 To cb_VchType.Items.Count - 1
                sSearchString2 = ""

                sSearchString2 = LCase(cb_VchType.Items(n).ToString)


                'This section is in charge of finding the Text that you want.


                If sSearchString2.Contains(LCase("Invoice Type")) Or sSearchString2.Contains(LCase("InvoiceType")) Or sSearchString2.Contains(LCase("Voucher Type")) Or sSearchString2.Contains(LCase("Vch Type")) Or sSearchString2.Contains(LCase("VchType")) Then
                    'Set the combo box to the following item
                    'Specify the position of the combo box item you want.
                    cb_VchType.SelectedIndex = n


                    'Exits the for loop since it already found the Text.
                    Exit For
                End If
            Next n
        Catch ex As Exception

        End Try

        Dim sSearchString3 = ""
        Try

            ' Only three phrases qualify: "recipient name", "recipientname" and "party name". A
            ' column called "PartyName" with no space does not match. cb_PartyName itself gets no
            ' preselection in this method.
            For n = 0 To cb_LedgerName.Items.Count - 1
                sSearchString3 = ""

                sSearchString3 = LCase(cb_LedgerName.Items(n).ToString)


                'This section is in charge of finding the Text that you want.


                If sSearchString3.Contains(LCase("Recipient Name")) Or sSearchString3.Contains(LCase("RecipientName")) Or sSearchString3.Contains(LCase("Party Name")) Then
                    'Set the combo box to the following item
                    'Specify the position of the combo box item you want.
                    cb_LedgerName.SelectedIndex = n


                    'Exits the for loop since it already found the Text.
                    Exit For
                End If
            Next n
        Catch ex As Exception

        End Try
        Dim sSearchString4 = ""
        Try
            ' VB gives And priority over Or, so the test reads (taxable And amount) Or (taxable
            ' And amt): the name needs "taxable" plus either "amount" or "amt". "Taxable Value"
            ' fails and "Taxable Amt" passes. Only gCFNum-accepted fields are candidates here.
            For n = 0 To cb_CrAmt.Items.Count - 1
                sSearchString4 = ""

                sSearchString4 = LCase(cb_CrAmt.Items(n).ToString)


                'This section is in charge of finding the Text that you want.


                If sSearchString4.Contains(LCase("Taxable")) And sSearchString4.Contains(LCase("Amount")) Or sSearchString4.Contains(LCase("Taxable")) And sSearchString4.Contains(LCase("Amt")) Then
                    'Set the combo box to the following item
                    'Specify the position of the combo box item you want.
                    cb_CrAmt.SelectedIndex = n


                    'Exits the for loop since it already found the Text.
                    Exit For
                End If
            Next n
        Catch ex As Exception

        End Try
        Dim sSearchString4B = ""
        Try
            ' Uses the same test as cb_CrAmt, but over every field, so it can choose a column that
            ' the gCFNum filter kept out of cb_CrAmt.
            For n = 0 To cb_GSTSalesAmt2.Items.Count - 1
                sSearchString4B = ""

                sSearchString4B = LCase(cb_GSTSalesAmt2.Items(n).ToString)


                'This section is in charge of finding the Text that you want.


                If sSearchString4B.Contains(LCase("Taxable")) And sSearchString4B.Contains(LCase("Amount")) Or sSearchString4B.Contains(LCase("Taxable")) And sSearchString4B.Contains(LCase("Amt")) Then
                    'Set the combo box to the following item
                    'Specify the position of the combo box item you want.
                    cb_GSTSalesAmt2.SelectedIndex = n


                    'Exits the for loop since it already found the Text.
                    Exit For
                End If
            Next n
        Catch ex As Exception

        End Try
        Dim sSearchString5 = ""
        Try
            ' Because And binds tighter than Or, the last operand, plain "igst", makes the first
            ' two clauses redundant: any listed field whose name contains "igst" qualifies. For
            ' example, "IGST Rate %" is taken if gCFNum accepts it and it precedes "IGST Amount".
            For n = 0 To cb_IGSTAmt.Items.Count - 1
                sSearchString5 = ""

                sSearchString5 = LCase(cb_IGSTAmt.Items(n).ToString)


                'This section is in charge of finding the Text that you want.


                If sSearchString5.Contains(LCase("IGST")) And sSearchString5.Contains(LCase("Amount")) Or sSearchString5.Contains(LCase("IGST")) And sSearchString5.Contains(LCase("Amt")) Or sSearchString5.Contains(LCase("IGST")) Then
                    'Set the combo box to the following item
                    'Specify the position of the combo box item you want.
                    cb_IGSTAmt.SelectedIndex = n


                    'Exits the for loop since it already found the Text.
                    Exit For
                End If
            Next n
        Catch ex As Exception

        End Try
        Dim sSearchString5B = ""
        Try
            ' Uses the same "igst" rule as cb_IGSTAmt over the unfiltered list, so a non-numeric
            ' IGST column earlier in the field order wins here.
            For n = 0 To cb_IGSTAmt2.Items.Count - 1
                sSearchString5B = ""

                sSearchString5B = LCase(cb_IGSTAmt2.Items(n).ToString)


                'This section is in charge of finding the Text that you want.


                If sSearchString5B.Contains(LCase("IGST")) And sSearchString5B.Contains(LCase("Amount")) Or sSearchString5B.Contains(LCase("IGST")) And sSearchString5B.Contains(LCase("Amt")) Or sSearchString5B.Contains(LCase("IGST")) Then
                    'Set the combo box to the following item
                    'Specify the position of the combo box item you want.
                    cb_IGSTAmt2.SelectedIndex = n


                    'Exits the for loop since it already found the Text.
                    Exit For
                End If
            Next n
        Catch ex As Exception

        End Try
        Dim sSearchString6 = ""
        Try
            ' Any listed field containing "sgst" anywhere in its name qualifies, with no word
            ' boundaries. A single column such as "CGST/SGST Amt" would be preselected both here
            ' and in cb_CGSTAmt.
            For n = 0 To cb_SGSTAmt.Items.Count - 1
                sSearchString6 = ""

                sSearchString6 = LCase(cb_SGSTAmt.Items(n).ToString)


                'This section is in charge of finding the Text that you want.


                If sSearchString6.Contains(LCase("SGST")) And sSearchString6.Contains(LCase("Amount")) Or sSearchString6.Contains(LCase("SGST")) And sSearchString6.Contains(LCase("Amt")) Or sSearchString6.Contains(LCase("SGST")) Then
                    'Set the combo box to the following item
                    'Specify the position of the combo box item you want.
                    cb_SGSTAmt.SelectedIndex = n


                    'Exits the for loop since it already found the Text.
                    Exit For
                End If
            Next n
        Catch ex As Exception

        End Try

        Dim sSearchString6B = ""
        Try
            ' Uses the same "sgst" rule as cb_SGSTAmt but over every field, so the choice can
            ' differ when a non-numeric SGST column comes first.
            For n = 0 To cb_SGSTAmt2.Items.Count - 1
                sSearchString6B = ""

                sSearchString6B = LCase(cb_SGSTAmt2.Items(n).ToString)


                'This section is in charge of finding the Text that you want.


                If sSearchString6B.Contains(LCase("SGST")) And sSearchString6B.Contains(LCase("Amount")) Or sSearchString6B.Contains(LCase("SGST")) And sSearchString6B.Contains(LCase("Amt")) Or sSearchString6B.Contains(LCase("SGST")) Then
                    'Set the combo box to the following item
                    'Specify the position of the combo box item you want.
                    cb_SGSTAmt2.SelectedIndex = n


                    'Exits the for loop since it already found the Text.
                    Exit For
                End If
            Next n
        Catch ex As Exception

        End Try

        Dim sSearchString7 = ""
        Try
            ' Matches any listed field containing "discount", such as "Discount %" or "Cash
            ' Discount". The first one in field order wins.
            For n = 0 To cb_discountAmt.Items.Count - 1
                sSearchString7 = ""

                sSearchString7 = LCase(cb_discountAmt.Items(n).ToString)


                'This section is in charge of finding the Text that you want.


                If sSearchString7.Contains(LCase("Discount")) Then
                    'Set the combo box to the following item
                    'Specify the position of the combo box item you want.
                    cb_discountAmt.SelectedIndex = n


                    'Exits the for loop since it already found the Text.
                    Exit For
                End If
            Next n
        Catch ex As Exception

        End Try

        Dim sSearchString8 = ""
        Try
            ' "round" alone covers the other three spellings, so any listed field containing
            ' "round" qualifies, including names like "Rounding Diff".
            For n = 0 To cb_roundoffAmt.Items.Count - 1
                sSearchString8 = ""

                sSearchString8 = LCase(cb_roundoffAmt.Items(n).ToString)


                'This section is in charge of finding the Text that you want.


                If sSearchString8.Contains(LCase("roundoff")) Or sSearchString8.Contains(LCase("round-off")) Or sSearchString8.Contains(LCase("round off")) Or sSearchString8.Contains(LCase("round")) Then
                    'Set the combo box to the following item
                    'Specify the position of the combo box item you want.
                    cb_roundoffAmt.SelectedIndex = n


                    'Exits the for loop since it already found the Text.
                    Exit For
                End If
            Next n
        Catch ex As Exception

        End Try

        Dim sSearchString9 = ""
        Try
            ' Any listed field containing "cgst" qualifies, following the same reduction as the
            ' IGST and SGST searches, because the bare "cgst" clause makes the others redundant.
            For n = 0 To cb_CGSTAmt.Items.Count - 1
                sSearchString9 = ""

                sSearchString9 = LCase(cb_CGSTAmt.Items(n).ToString)


                'This section is in charge of finding the Text that you want.


                If sSearchString9.Contains(LCase("CGST")) And sSearchString9.Contains(LCase("Amount")) Or sSearchString9.Contains(LCase("CGST")) And sSearchString9.Contains(LCase("Amt")) Or sSearchString9.Contains(LCase("CGST")) Then
                    'Set the combo box to the following item
                    'Specify the position of the combo box item you want.
                    cb_CGSTAmt.SelectedIndex = n


                    'Exits the for loop since it already found the Text.
                    Exit For
                End If
            Next n
        Catch ex As Exception

        End Try
        Dim sSearchString9B = ""
        Try
            ' Uses the same "cgst" rule over the unfiltered list of every field.
            For n = 0 To cb_CGSTAmt2.Items.Count - 1
                sSearchString9B = ""

                sSearchString9B = LCase(cb_CGSTAmt2.Items(n).ToString)


                'This section is in charge of finding the Text that you want.


                If sSearchString9B.Contains(LCase("CGST")) And sSearchString9B.Contains(LCase("Amount")) Or sSearchString9B.Contains(LCase("CGST")) And sSearchString9B.Contains(LCase("Amt")) Or sSearchString9B.Contains(LCase("CGST")) Then
                    'Set the combo box to the following item
                    'Specify the position of the combo box item you want.
                    cb_CGSTAmt2.SelectedIndex = n


                    'Exits the for loop since it already found the Text.
                    Exit For
                End If
            Next n
        Catch ex As Exception

        End Try

        Dim sSearchString10 = ""
        Try
            ' Unlike the IGST, CGST and SGST searches, there is no bare "cess" clause. The name
            ' needs "cess" together with "amount" or "amt", so a numeric field called just "Cess"
            ' stays unselected. Because this is a plain substring test, "Process Amount" would
            ' also qualify.
            For n = 0 To cb_CessAmt.Items.Count - 1
                sSearchString10 = ""

                sSearchString10 = LCase(cb_CessAmt.Items(n).ToString)


                'This section is in charge of finding the Text that you want.


                If sSearchString10.Contains(LCase("Cess")) And sSearchString10.Contains(LCase("Amount")) Or sSearchString10.Contains(LCase("Cess")) And sSearchString10.Contains(LCase("Amt")) Then
                    'Set the combo box to the following item
                    'Specify the position of the combo box item you want.
                    cb_CessAmt.SelectedIndex = n


                    'Exits the for loop since it already found the Text.
                    Exit For
                End If
            Next n
        Catch ex As Exception

        End Try
        Dim sSearchString10B = ""
        Try
            ' Uses the same Cess rule as cb_CessAmt but over every field.
            For n = 0 To cb_CessAmt2.Items.Count - 1
                sSearchString10B = ""

                sSearchString10B = LCase(cb_CessAmt2.Items(n).ToString)


                'This section is in charge of finding the Text that you want.


                If sSearchString10B.Contains(LCase("Cess")) And sSearchString10B.Contains(LCase("Amount")) Or sSearchString10B.Contains(LCase("Cess")) And sSearchString10B.Contains(LCase("Amt")) Then
                    'Set the combo box to the following item
                    'Specify the position of the combo box item you want.
                    cb_CessAmt2.SelectedIndex = n


                    'Exits the for loop since it already found the Text.
                    Exit For
                End If
            Next n
        Catch ex As Exception

        End Try
        Try
            ' Runs only after all preselection, and only when no duplicates were found. Its own
            ' Try means a failure here does not stop GetcolumnForMultipleEntry from running.
            LoadGSTSalesDetails()
        Catch ex As Exception

        End Try

        Try
            ' This is the last step. It runs after the combos hold their final items and default
            ' selections, and any exception it raises is swallowed.
            GetcolumnForMultipleEntry()

        Catch ex As Exception

        End Try

    End Sub

End Class
