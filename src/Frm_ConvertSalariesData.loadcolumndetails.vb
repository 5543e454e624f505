' Rebuilds the column-mapping controls of the salaries conversion form from the header list in
' GlobalVariable1.gCFOrderFields. loadcolumndetails clears every list, then walks the headers
' once: it records repeated names in the shared duplicate lists, feeds date-typed names to the
' date combo, text-typed names (gCFStr) to the text combos and checklists, and every name to the
' amount-style controls, lst1 and the datatab columns. If any header repeats it sets
' Duplicate_ColumnAvailable_Salaries to "Yes" and stops. Otherwise it attaches one shared
' autocomplete source built from lst1 and preselects four combos by keyword. The progress display
' opened at the start is closed by GlobalVariable1.EndPrb on both of the exits reached through the
' normal path.
Partial Public Class Frm_ConvertSalariesData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Can be called again for a new worksheet, because every item list, datatab and the duplicate
    ''' lists are emptied before being refilled.
    ''' </summary>
    Protected Sub loadcolumndetails()
        ' Scratch strings for the four keyword searches at the end; each holds the lowercased text
        ' of the item being tested.
        Dim dateText, nameText, narrationText, amountText As String
        ' An exception from any one style assignment skips the rest of the block and is discarded.
        Try
            ' DropDown keeps each combo's text editable, which the custom-source autocomplete set
            ' further down needs.
            cb_SelectDate.DropDownStyle = ComboBoxStyle.DropDown
            cb_employeeName.DropDownStyle = ComboBoxStyle.DropDown
            Cbo_LedgerWiseNarration.DropDownStyle = ComboBoxStyle.DropDown
            cb_SalaryPayable.DropDownStyle = ComboBoxStyle.DropDown
            cb_TransType.DropDownStyle = ComboBoxStyle.DropDown
            cb_PartyName.DropDownStyle = ComboBoxStyle.DropDown
            cb_BuyerName.DropDownStyle = ComboBoxStyle.DropDown
            cb_ValueDate.DropDownStyle = ComboBoxStyle.DropDown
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
            cb_BillType.DropDownStyle = ComboBoxStyle.DropDown
            cb_RefName.DropDownStyle = ComboBoxStyle.DropDown
            cb_CreditPeriod.DropDownStyle = ComboBoxStyle.DropDown
            cb_BWDebit.DropDownStyle = ComboBoxStyle.DropDown
            cb_BWCredit.DropDownStyle = ComboBoxStyle.DropDown
        Catch ex As Exception
        End Try
        ' Clearing first stops a second call from stacking a new set of headers on top of the old
        ' ones. The chkl_ checklists are cleared here too but get no placeholder below.
        cb_SelectDate.Items.Clear()
        chkl_CostCentresHeaders.Items.Clear()
        chkl_CostCategory.Items.Clear()
        cb_employeeName.Items.Clear()
        Cbo_LedgerWiseNarration.Items.Clear()
        chkl_CostCentre.Items.Clear()
        chkl_SelectDeductions.Items.Clear()
        chkl_SelectEarnings.Items.Clear()
        cb_SalaryPayable.Items.Clear()
        cb_TransType.Items.Clear()
        cb_PartyName.Items.Clear()
        cb_BuyerName.Items.Clear()
        cb_ValueDate.Items.Clear()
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
        cb_BillType.Items.Clear()
        cb_RefName.Items.Clear()
        cb_CreditPeriod.Items.Clear()
        cb_BWDebit.Items.Clear()
        cb_BWCredit.Items.Clear()
        ' datatab is rebuilt with one column per distinct header name, so its old columns and rows
        ' are dropped first.
        datatab.Columns.Clear()
        datatab.Rows.Clear()
        ' The progress display stays up until EndPrb runs, either at the duplicate exit or at the
        ' end of the method.
        WINCER_PF.processThread.Show("Reading Worksheet...Please wait")
        ' Called before any GlobalVariable1 list is read below, so the loop sees the values it
        ' loads.
        GlobalVariable1.LoadGlobalVariables()
        ' The placeholder sits at index 0 of every combo, so the first real column is at index 1.
        ' Its text contains none of the keywords used in the searches at the end, so it is never
        ' preselected.
        cb_SelectDate.Items.Add("----Select the column----")
        cb_employeeName.Items.Add("----Select the column----")
        Cbo_LedgerWiseNarration.Items.Add("----Select the column----")
        cb_SalaryPayable.Items.Add("----Select the column----")
        cb_TransType.Items.Add("----Select the column----")
        cb_PartyName.Items.Add("----Select the column----")
        cb_BuyerName.Items.Add("----Select the column----")
        cb_ValueDate.Items.Add("----Select the column----")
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
        cb_BillType.Items.Add("----Select the column----")
        cb_RefName.Items.Add("----Select the column----")
        cb_CreditPeriod.Items.Add("----Select the column----")
        cb_BWDebit.Items.Add("----Select the column----")
        cb_BWCredit.Items.Add("----Select the column----")
        ' These three lists work together as a seen-set plus the names and positions of repeats.
        ' They are emptied so that detection reflects only the current header list.
        GlobalVariable1.Ary_DuplicateColumnAvailable_Salaries.Clear()
        GlobalVariable1.Ary_ListOfDuplicateColumns_Salaries.Clear()
        GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Clear()
        ' lst1 is rebuilt to feed the autocomplete source. lstNumChars and lstNumMoney are
        ' appended to below but are not cleared in this method.
        lst1.Clear()
        ' k is the zero-based position of each header, and the loop follows the order of
        ' gCFOrderFields.
        For k As Integer = 0 To GlobalVariable1.gCFOrderFields.Count - 1
            Try
                ' The first time a name appears it enters the seen-set. Each later appearance is
                ' logged with its name and its 1-based position. For example, headers A, B, A give
                ' duplicate names [A] and positions [3]. The test uses the raw name, before "#" is
                ' swapped for ".".
                If GlobalVariable1.Ary_DuplicateColumnAvailable_Salaries.Contains(GlobalVariable1.gCFOrderFields(k).ToString()) Then
                    GlobalVariable1.Ary_ListOfDuplicateColumns_Salaries.Add(GlobalVariable1.gCFOrderFields(k).ToString())
                    GlobalVariable1.Ary_ListOfDuplicateColumnsNo_Salaries.Add(k + 1)
                Else
                    GlobalVariable1.Ary_DuplicateColumnAvailable_Salaries.Add(GlobalVariable1.gCFOrderFields(k).ToString())
                End If
            Catch ex As Exception
            End Try
            ' Membership in gCFDate is tested on the raw name, while the combo shows the name with
            ' every "#" replaced by ".". This is not inside the Try above, so an exception here
            ' leaves the method.
            If GlobalVariable1.gCFDate.Contains(GlobalVariable1.gCFOrderFields(k).ToString()) Then cb_SelectDate.Items.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
            ' Only headers listed in gCFStr reach the name, narration, cost-centre and party or
            ' tax detail controls, plus lstNumChars.
            If GlobalVariable1.gCFStr.Contains(GlobalVariable1.gCFOrderFields(k).ToString()) Then
                cb_employeeName.Items.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
                Cbo_LedgerWiseNarration.Items.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
                chkl_CostCategory.Items.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
                chkl_CostCentre.Items.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
                chkl_CostCentresHeaders.Items.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
                lstNumChars.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
                cb_TransType.Items.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
                cb_PartyName.Items.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
                cb_BuyerName.Items.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
                cb_ValueDate.Items.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
                cb_SalesRefNo.Items.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
                cb_EnteredBy.Items.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
                cb_InstNo.Items.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
                cb_BillDueDate.Items.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
                cb_GSTIN.Items.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
                cb_GSTRegType.Items.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
                cb_Pan.Items.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
                cb_VatTinNo.Items.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
                cb_CSTNo.Items.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
                cb_Address1.Items.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
                cb_StateName.Items.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
                cb_Country.Items.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
                cb_PlaceOfSupply.Items.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
                cb_BillType.Items.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
                cb_RefName.Items.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
                cb_CreditPeriod.Items.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
            End If
            ' The controls from here down receive every header whatever its type. Because of this,
            ' cb_SalaryPayable, the earnings and deductions lists and the BW combos can offer text
            ' and date columns too.
            chkl_SelectEarnings.Items.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
            chkl_SelectDeductions.Items.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
            cb_SalaryPayable.Items.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
            lstNumMoney.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
            cb_BWDebit.Items.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
            cb_BWCredit.Items.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
            lst1.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
            ' Columns.Add throws when datatab already has a column of that name, and the catch
            ' skips it. Raw names "A#B" and "A.B" both become "A.B", so the second one is dropped
            ' here even though the duplicate check above does not flag it.
            Try
                datatab.Columns.Add(GlobalVariable1.gCFOrderFields(k).ToString().Replace("#", "."))
            Catch ex As Exception
            End Try
        Next
        Try
            ' An empty repeat list lets setup carry on. With one or more repeats the flag is set
            ' and the method leaves before autocomplete and defaults are applied.
            If GlobalVariable1.Ary_ListOfDuplicateColumns_Salaries.Count = 0 Then
            Else
                ' This method only ever sets the flag to "Yes"; it never sets it back.
                GlobalVariable1.Duplicate_ColumnAvailable_Salaries = "Yes"
                ' Any repeated header stops the setup here. Autocomplete and the default selections
                ' are skipped, and the flag set above is the only sign of why.
                GlobalVariable1.EndPrb()
                Return
            End If
        Catch ex As Exception
        End Try
        Try
            ' MySource1 is refilled from lst1, which holds every header with "#" replaced and no
            ' placeholder. As a result, each combo below suggests all columns, even combos whose
            ' item list holds only date or text columns.
            MySource1.Clear()
            MySource1.AddRange(lst1.ToArray())
            ' Every combo is given the same MySource1 object, so a later change to it affects the
            ' suggestions of all of them at once.
            cb_SelectDate.AutoCompleteCustomSource = MySource1
            cb_SelectDate.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_SelectDate.AutoCompleteSource = AutoCompleteSource.CustomSource
            cb_employeeName.AutoCompleteCustomSource = MySource1
            cb_employeeName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_employeeName.AutoCompleteSource = AutoCompleteSource.CustomSource
            Cbo_LedgerWiseNarration.AutoCompleteCustomSource = MySource1
            Cbo_LedgerWiseNarration.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            Cbo_LedgerWiseNarration.AutoCompleteSource = AutoCompleteSource.CustomSource
            cb_SalaryPayable.AutoCompleteCustomSource = MySource1
            cb_SalaryPayable.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_SalaryPayable.AutoCompleteSource = AutoCompleteSource.CustomSource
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
            cb_BWDebit.AutoCompleteCustomSource = MySource1
            cb_BWDebit.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_BWDebit.AutoCompleteSource = AutoCompleteSource.CustomSource
            cb_BWCredit.AutoCompleteCustomSource = MySource1
            cb_BWCredit.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_BWCredit.AutoCompleteSource = AutoCompleteSource.CustomSource
        Catch ex As Exception
        End Try
        ' Each of the four searches below picks the first item whose lowercased text contains a
        ' keyword, then stops. If nothing matches, the selection is left as it was after the
        ' clear.
        dateText = ""
        Try
            ' For example, items ["----Select the column----", "Emp Code", "Pay Date"] select
            ' index 2, because "pay date" contains "date".
            For i As Integer = 0 To cb_SelectDate.Items.Count - 1
                dateText = ""
                dateText = LCase(cb_SelectDate.Items(i).ToString())
                If dateText.Contains(LCase("Date")) Then
                    ' Exit For keeps the earliest match, so with "Join Date" listed before "Pay
                    ' Date" the join date column is chosen.
                    cb_SelectDate.SelectedIndex = i
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
        nameText = ""
        Try
            For i As Integer = 0 To cb_employeeName.Items.Count - 1
                nameText = ""
                nameText = LCase(cb_employeeName.Items(i).ToString())
                ' "name" is contained in both longer keywords, so any text column whose header
                ' includes "name" matches. The first such header wins, for example "Father Name"
                ' if it comes before "Employee Name".
                If nameText.Contains(LCase("Employee Name")) Or nameText.Contains(LCase("EmployeeName")) Or nameText.Contains(LCase("Name")) Then
                    cb_employeeName.SelectedIndex = i
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
        narrationText = ""
        Try
            For i As Integer = 0 To Cbo_LedgerWiseNarration.Items.Count - 1
                narrationText = ""
                narrationText = LCase(Cbo_LedgerWiseNarration.Items(i).ToString())
                ' Only the spelled-out forms "ledger wise narration" and "ledgerwisenarration"
                ' match. A header such as "Narration" alone leaves the combo unselected.
                If narrationText.Contains(LCase("LedgerWiseNarration")) Or narrationText.Contains(LCase("Ledger Wise Narration")) Then
                    Cbo_LedgerWiseNarration.SelectedIndex = i
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
        amountText = ""
        Try
            For i As Integer = 0 To cb_SalaryPayable.Items.Count - 1
                amountText = ""
                amountText = LCase(cb_SalaryPayable.Items(i).ToString())
                ' cb_SalaryPayable lists every header, so the net amount column is found whatever
                ' type it was given. Headers such as "Net Amount Payable" also match, because the
                ' test only checks that the keyword is contained.
                If amountText.Contains(LCase("Net Amount")) Or amountText.Contains(LCase("NetAmount")) Then
                    cb_SalaryPayable.SelectedIndex = i
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
        ' This closes the progress display opened before the header scan, on the path where no
        ' duplicates were found.
        GlobalVariable1.EndPrb()
    End Sub
End Class
