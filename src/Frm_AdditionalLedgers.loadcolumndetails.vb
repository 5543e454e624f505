' Keeps each additional ledger's pair of checkboxes mutually exclusive, switching the ledger name
' between a free-text box and a column dropdown, and fills the form's column dropdowns from
' gCFOrderFields. Checking a name checkbox clears its amount partner, whose handler re-enables the
' name controls before the combo box is shown. Checking an amount checkbox clears the name partner
' and then disables both name controls. loadcolumndetails empties twenty dropdowns, calls
' LoadGlobalVariables, refills them with a placeholder plus every field, and attaches one shared
' autocomplete list. It then preselects the first taxable, tax, discount or cess amount column
' whose name matches a keyword.
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports System.Data.OleDb
Imports System.Runtime.InteropServices


Partial Public Class Frm_AdditionalLedgers
    Inherits Form

#Region "Checkboxes change event"
    '/* ----------------------------------------------------*/
    '---START
    '(05-12-2023)    (1.0.8)




    Private Sub Chk_LedgerNameAmt1_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_LedgerNameAmt1.CheckedChanged
        ' Checking the amount option for ledger 1 clears the name option first. If that option was
        ' checked, its CheckedChanged handler runs during this assignment, before the disabling
        ' lines, so the disabled state is what remains.
        If Chk_LedgerNameAmt1.Checked = True Then
            Chk_LedgerName1.Checked = False
            Txt_LedgerName1.Enabled = False
            Cbo_LedgerName1.Enabled = False
        Else
            ' Unchecking re-enables both controls but leaves visibility alone, so whichever of the
            ' text box or combo box was showing stays showing.
            Txt_LedgerName1.Enabled = True
            Cbo_LedgerName1.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Checking the name option clears the amount option first. That raises
    ''' Chk_LedgerNameAmt2_CheckedChanged, whose else branch re-enables Txt_LedgerName2 and
    ''' Cbo_LedgerName2, so the combo box shown here ends up enabled. A CheckBox raises
    ''' CheckedChanged only when its value really changes, so nothing fires if the amount option was
    ''' already clear.
    ''' </summary>
    Private Sub Chk_LedgerName2_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_LedgerName2.CheckedChanged
        If Chk_LedgerName2.Checked = True Then
            Chk_LedgerNameAmt2.Checked = False
            Txt_LedgerName2.Visible = False
            Cbo_LedgerName2.Visible = True
        Else
            ' Unchecked: the free-text box comes back and the column dropdown is hidden; the
            ' enabled state is left as it was.
            Txt_LedgerName2.Visible = True
            Cbo_LedgerName2.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Worked case: with the name option checked, the combo is visible. Checking this box unchecks
    ''' the name option, and that handler shows Txt_LedgerName2 and hides the combo. The next two
    ''' lines then disable both, leaving a visible but disabled text box.
    ''' </summary>
    Private Sub Chk_LedgerNameAmt2_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_LedgerNameAmt2.CheckedChanged
        If Chk_LedgerNameAmt2.Checked = True Then
            Chk_LedgerName2.Checked = False
            Txt_LedgerName2.Enabled = False
            Cbo_LedgerName2.Enabled = False
        Else
            ' The name handler relies on this branch to re-enable the controls when it clears this
            ' box.
            Txt_LedgerName2.Enabled = True
            Cbo_LedgerName2.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Ledger 3 follows the same pairing as ledger 2. The Checked = False assignment re-enters
    ''' Chk_LedgerNameAmt3_CheckedChanged before the visibility lines run, so the visibility set
    ''' here is final.
    ''' </summary>
    Private Sub Chk_LedgerName3_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_LedgerName3.CheckedChanged
        If Chk_LedgerName3.Checked = True Then
            Chk_LedgerNameAmt3.Checked = False
            Txt_LedgerName3.Visible = False
            Cbo_LedgerName3.Visible = True
        Else
            Txt_LedgerName3.Visible = True
            Cbo_LedgerName3.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' When the name option had been checked, the result is a visible, disabled Txt_LedgerName3
    ''' with the combo hidden, because the name handler's else branch runs before the two disabling
    ''' lines.
    ''' </summary>
    Private Sub Chk_LedgerNameAmt3_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_LedgerNameAmt3.CheckedChanged
        If Chk_LedgerNameAmt3.Checked = True Then
            Chk_LedgerName3.Checked = False
            Txt_LedgerName3.Enabled = False
            Cbo_LedgerName3.Enabled = False
        Else
            Txt_LedgerName3.Enabled = True
            Cbo_LedgerName3.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Ledger 4 name option. Clearing the amount partner re-enables both controls through its
    ''' handler, then the combo box replaces the text box.
    ''' </summary>
    Private Sub Chk_LedgerName4_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_LedgerName4.CheckedChanged
        If Chk_LedgerName4.Checked = True Then
            Chk_LedgerNameAmt4.Checked = False
            Txt_LedgerName4.Visible = False
            Cbo_LedgerName4.Visible = True
        Else
            Txt_LedgerName4.Visible = True
            Cbo_LedgerName4.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Ledger 4 amount option. The name partner is cleared first so its visibility change happens
    ''' before both controls are disabled.
    ''' </summary>
    Private Sub Chk_LedgerNameAmt4_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_LedgerNameAmt4.CheckedChanged
        If Chk_LedgerNameAmt4.Checked = True Then
            Chk_LedgerName4.Checked = False
            Txt_LedgerName4.Enabled = False
            Cbo_LedgerName4.Enabled = False
        Else
            Txt_LedgerName4.Enabled = True
            Cbo_LedgerName4.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Cancel path: ClearAdditionalLedgerValues finishes before Close is called, so the reset is
    ''' complete before the form begins closing.
    ''' </summary>
    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        'global variable reset
        ClearAdditionalLedgerValues()

        Me.Close()
    End Sub

    '(05-12-2023)    (1.0.8)
    '---END
    '/* ----------------------------------------------------*/


#End Region

#Region "Autoselect Additional Ledger dropdown"
    ''' <summary>
    ''' Rebuilds the twenty column dropdowns in a fixed order: style, clear, LoadGlobalVariables,
    ''' placeholder, fields, autocomplete, then keyword preselection. Each dropdown ends with the
    ''' placeholder at index 0 followed by one entry per gCFOrderFields item, so field i sits at
    ''' index i + 1. Separate Try blocks stop a failure in one step from blocking later steps, and
    ''' caught errors are dropped without notice.
    ''' </summary>
    Protected Sub loadcolumndetails()
        ' Autoselect specified options in each dropdown combo box
        ' load the columns to combobox
        Try
            ' Custom-source autocomplete needs an editable box, so these ten are switched to
            ' DropDown before their autocomplete settings are applied below.
            cb_CrAmt_AdLeg.DropDownStyle = ComboBoxStyle.DropDown
            cb_IGSTAmt_AdLeg.DropDownStyle = ComboBoxStyle.DropDown
            cb_SGSTAmt_AdLeg.DropDownStyle = ComboBoxStyle.DropDown
            cb_discountAmt_AdLeg.DropDownStyle = ComboBoxStyle.DropDown
            cb_CGSTAmt_AdLeg.DropDownStyle = ComboBoxStyle.DropDown
            cb_CessAmt_AdLeg.DropDownStyle = ComboBoxStyle.DropDown

            Cbo_LedgerNameAmt1.DropDownStyle = ComboBoxStyle.DropDown
            Cbo_LedgerNameAmt2.DropDownStyle = ComboBoxStyle.DropDown
            Cbo_LedgerNameAmt3.DropDownStyle = ComboBoxStyle.DropDown
            Cbo_LedgerNameAmt4.DropDownStyle = ComboBoxStyle.DropDown
        Catch ex As Exception

        End Try

        ' Clearing first stops repeated calls from stacking duplicate entries in these dropdowns,
        ' and it also drops any earlier selection.
        cb_CrAmt_AdLeg.Items.Clear()
        cb_IGSTAmt_AdLeg.Items.Clear()
        cb_SGSTAmt_AdLeg.Items.Clear()
        cb_discountAmt_AdLeg.Items.Clear()
        cb_CGSTAmt_AdLeg.Items.Clear()
        cb_CessAmt_AdLeg.Items.Clear()

        Cbo_LedgerNameAmt1.Items.Clear()
        Cbo_LedgerNameAmt2.Items.Clear()
        Cbo_LedgerNameAmt3.Items.Clear()
        Cbo_LedgerNameAmt4.Items.Clear()

        cb_GSTSales.Items.Clear()
        cb_IGSTLedger.Items.Clear()
        cb_CGSTLedger.Items.Clear()
        cb_SGSTLedger.Items.Clear()
        cb_CessLedger.Items.Clear()
        cb_discountLedger.Items.Clear()

        Cbo_LedgerName1.Items.Clear()
        Cbo_LedgerName2.Items.Clear()
        Cbo_LedgerName3.Items.Clear()
        Cbo_LedgerName4.Items.Clear()

        ' LoadGlobalVariables runs after the clear and before the fill, so the loop below reads
        ' gCFOrderFields only once this call has returned.
        Call LoadGlobalVariables()


        ' Index 0 of every dropdown is this placeholder. No keyword below matches it, so it is
        ' never preselected. It is also kept out of lst1, so autocomplete never suggests it.
        cb_CrAmt_AdLeg.Items.Add("----Select the column----")
        cb_IGSTAmt_AdLeg.Items.Add("----Select the column----")
        cb_SGSTAmt_AdLeg.Items.Add("----Select the column----")
        cb_discountAmt_AdLeg.Items.Add("----Select the column----")
        cb_CGSTAmt_AdLeg.Items.Add("----Select the column----")
        cb_CessAmt_AdLeg.Items.Add("----Select the column----")

        Cbo_LedgerNameAmt1.Items.Add("----Select the column----")
        Cbo_LedgerNameAmt2.Items.Add("----Select the column----")
        Cbo_LedgerNameAmt3.Items.Add("----Select the column----")
        Cbo_LedgerNameAmt4.Items.Add("----Select the column----")

        cb_GSTSales.Items.Add("----Select the column----")
        cb_IGSTLedger.Items.Add("----Select the column----")
        cb_CGSTLedger.Items.Add("----Select the column----")
        cb_SGSTLedger.Items.Add("----Select the column----")
        cb_CessLedger.Items.Add("----Select the column----")
        cb_discountLedger.Items.Add("----Select the column----")

        Cbo_LedgerName1.Items.Add("----Select the column----")
        Cbo_LedgerName2.Items.Add("----Select the column----")
        Cbo_LedgerName3.Items.Add("----Select the column----")
        Cbo_LedgerName4.Items.Add("----Select the column----")

        ' Each field is added with every # turned into a dot, so a field stored as Taxable#Amt
        ' shows as Taxable.Amt in all twenty boxes and in lst1. An empty gCFOrderFields leaves
        ' only the placeholder, and the preselection loops then find no match.
        For i = 0 To gCFOrderFields.Count - 1
            cb_GSTSales.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_CrAmt_AdLeg.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_IGSTAmt_AdLeg.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_SGSTAmt_AdLeg.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_discountAmt_AdLeg.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_CGSTAmt_AdLeg.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_CessAmt_AdLeg.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))

            ' lst1 receives the same text as the dropdowns and is the only feed for the shared
            ' autocomplete list.
            lst1.Add(gCFOrderFields(i).ToString.Replace("#", "."))


            cb_IGSTLedger.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_CGSTLedger.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_SGSTLedger.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_CessLedger.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            cb_discountLedger.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))

            Cbo_LedgerName1.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            Cbo_LedgerName2.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            Cbo_LedgerName3.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            Cbo_LedgerName4.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))

            Cbo_LedgerNameAmt1.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            Cbo_LedgerNameAmt2.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            Cbo_LedgerNameAmt3.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
            Cbo_LedgerNameAmt4.Items.Add(gCFOrderFields(i).ToString.Replace("#", "."))
        Next

        Try
            ' MySource1 is a single AutoCompleteStringCollection shared by every dropdown set
            ' below, so its contents drive the suggestions in all of them.
            MySource1.AddRange(lst1.ToArray) 'Add String Array to AutoComplete Source        
            cb_GSTSales.AutoCompleteCustomSource = MySource1
            ' SuggestAppend both lists matches and fills in the rest of the first match as the
            ' user types.
            cb_GSTSales.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_GSTSales.AutoCompleteSource = AutoCompleteSource.CustomSource
        Catch

        End Try

        ' Each of these boxes has its own Try, so a failure on one leaves the others configured.
        Try
            cb_CrAmt_AdLeg.AutoCompleteCustomSource = MySource1
            cb_CrAmt_AdLeg.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CrAmt_AdLeg.AutoCompleteSource = AutoCompleteSource.CustomSource
        Catch ex As Exception

        End Try

        Try
            cb_IGSTAmt_AdLeg.AutoCompleteCustomSource = MySource1
            cb_IGSTAmt_AdLeg.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_IGSTAmt_AdLeg.AutoCompleteSource = AutoCompleteSource.CustomSource
        Catch ex As Exception

        End Try

        Try
            cb_SGSTAmt_AdLeg.AutoCompleteCustomSource = MySource1
            cb_SGSTAmt_AdLeg.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_SGSTAmt_AdLeg.AutoCompleteSource = AutoCompleteSource.CustomSource
        Catch ex As Exception

        End Try

        Try
            cb_discountAmt_AdLeg.AutoCompleteCustomSource = MySource1
            cb_discountAmt_AdLeg.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_discountAmt_AdLeg.AutoCompleteSource = AutoCompleteSource.CustomSource
        Catch ex As Exception

        End Try

        Try
            cb_CGSTAmt_AdLeg.AutoCompleteCustomSource = MySource1
            cb_CGSTAmt_AdLeg.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CGSTAmt_AdLeg.AutoCompleteSource = AutoCompleteSource.CustomSource
        Catch ex As Exception

        End Try

        Try
            cb_CessAmt_AdLeg.AutoCompleteCustomSource = MySource1
            cb_CessAmt_AdLeg.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CessAmt_AdLeg.AutoCompleteSource = AutoCompleteSource.CustomSource
        Catch ex As Exception

        End Try

        Try
            Cbo_LedgerNameAmt1.AutoCompleteCustomSource = MySource1
            Cbo_LedgerNameAmt1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            Cbo_LedgerNameAmt1.AutoCompleteSource = AutoCompleteSource.CustomSource
        Catch ex As Exception

        End Try

        Try
            Cbo_LedgerNameAmt2.AutoCompleteCustomSource = MySource1
            Cbo_LedgerNameAmt2.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            Cbo_LedgerNameAmt2.AutoCompleteSource = AutoCompleteSource.CustomSource
        Catch ex As Exception

        End Try

        Try
            Cbo_LedgerNameAmt3.AutoCompleteCustomSource = MySource1
            Cbo_LedgerNameAmt3.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            Cbo_LedgerNameAmt3.AutoCompleteSource = AutoCompleteSource.CustomSource
        Catch ex As Exception

        End Try

        Try
            Cbo_LedgerNameAmt4.AutoCompleteCustomSource = MySource1
            Cbo_LedgerNameAmt4.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            Cbo_LedgerNameAmt4.AutoCompleteSource = AutoCompleteSource.CustomSource
        Catch ex As Exception

        End Try


        ' These ten share one Try, so an exception on one skips every box after it in this block.
        ' cb_GSTSales gets the same values here that it received above.
        Try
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

            Cbo_LedgerName1.AutoCompleteCustomSource = MySource1
            Cbo_LedgerName1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            Cbo_LedgerName1.AutoCompleteSource = AutoCompleteSource.CustomSource

            Cbo_LedgerName2.AutoCompleteCustomSource = MySource1
            Cbo_LedgerName2.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            Cbo_LedgerName2.AutoCompleteSource = AutoCompleteSource.CustomSource

            Cbo_LedgerName3.AutoCompleteCustomSource = MySource1
            Cbo_LedgerName3.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            Cbo_LedgerName3.AutoCompleteSource = AutoCompleteSource.CustomSource

            Cbo_LedgerName4.AutoCompleteCustomSource = MySource1
            Cbo_LedgerName4.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            Cbo_LedgerName4.AutoCompleteSource = AutoCompleteSource.CustomSource
        Catch ex As Exception

        End Try

        ' Preselection picks the first item whose lower-cased text holds taxable together with
        ' amount or amt, then stops. And binds tighter than Or, so the test reads (taxable and
        ' amount) or (taxable and amt). Example: for the items placeholder, Invoice.No and
        ' Taxable.Amt, index 2 is chosen. With no match, nothing is selected.
        Dim Cr_Amount As String = ""
        Try
            For i = 0 To cb_CrAmt_AdLeg.Items.Count - 1
                Cr_Amount = ""
                Cr_Amount = LCase(cb_CrAmt_AdLeg.Items(i).ToString)
                If Cr_Amount.Contains(LCase("Taxable")) And Cr_Amount.Contains(LCase("Amount")) Or Cr_Amount.Contains(LCase("Taxable")) And Cr_Amount.Contains(LCase("Amt")) Then
                    cb_CrAmt_AdLeg.SelectedIndex = i
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        ' IGST rule: igst plus amount or amt. Contains is case-sensitive, which is why both the
        ' item text and the keywords pass through LCase.
        Dim IGST_Amount As String = ""
        Try
            For i = 0 To cb_IGSTAmt_AdLeg.Items.Count - 1
                IGST_Amount = ""
                IGST_Amount = LCase(cb_IGSTAmt_AdLeg.Items(i).ToString)
                If IGST_Amount.Contains(LCase("IGST")) And IGST_Amount.Contains(LCase("Amount")) Or IGST_Amount.Contains(LCase("IGST")) And IGST_Amount.Contains(LCase("Amt")) Then
                    cb_IGSTAmt_AdLeg.SelectedIndex = i
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        ' SGST rule: SGST Amount lower-cases to sgst amount and matches, while a CGST column never
        ' does because sgst is not a substring of cgst.
        Dim SGST_Amount As String = ""
        Try
            For i = 0 To cb_SGSTAmt_AdLeg.Items.Count - 1
                SGST_Amount = ""
                SGST_Amount = LCase(cb_SGSTAmt_AdLeg.Items(i).ToString)
                If SGST_Amount.Contains(LCase("SGST")) And SGST_Amount.Contains(LCase("Amount")) Or SGST_Amount.Contains(LCase("SGST")) And SGST_Amount.Contains(LCase("Amt")) Then
                    cb_SGSTAmt_AdLeg.SelectedIndex = i
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        ' Matching is by substring, so the first item holding discount and amount or amt wins even
        ' if it has other words around them.
        Dim Dis_Amount As String = ""
        Try
            For i = 0 To cb_discountAmt_AdLeg.Items.Count - 1
                Dis_Amount = ""
                Dis_Amount = LCase(cb_discountAmt_AdLeg.Items(i).ToString)
                If Dis_Amount.Contains(LCase("Discount")) And Dis_Amount.Contains(LCase("Amount")) Or Dis_Amount.Contains(LCase("Discount")) And Dis_Amount.Contains(LCase("Amt")) Then
                    cb_discountAmt_AdLeg.SelectedIndex = i
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        ' CGST rule: the same test with cgst, and only the first matching index is kept.
        Dim CGST_Amount As String = ""
        Try
            For i = 0 To cb_CGSTAmt_AdLeg.Items.Count - 1
                CGST_Amount = ""
                CGST_Amount = LCase(cb_CGSTAmt_AdLeg.Items(i).ToString)
                If CGST_Amount.Contains(LCase("CGST")) And CGST_Amount.Contains(LCase("Amount")) Or CGST_Amount.Contains(LCase("CGST")) And CGST_Amount.Contains(LCase("Amt")) Then
                    cb_CGSTAmt_AdLeg.SelectedIndex = i
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        ' Cess rule: cess with amount or amt. The same test is reused below for the four ledger
        ' amount dropdowns.
        Dim CESS_Amount As String = ""
        Try
            For i = 0 To cb_CessAmt_AdLeg.Items.Count - 1
                CESS_Amount = ""
                CESS_Amount = LCase(cb_CessAmt_AdLeg.Items(i).ToString)
                If CESS_Amount.Contains(LCase("Cess")) And CESS_Amount.Contains(LCase("Amount")) Or CESS_Amount.Contains(LCase("Cess")) And CESS_Amount.Contains(LCase("Amt")) Then
                    cb_CessAmt_AdLeg.SelectedIndex = i
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        Dim LdgAmt1 As String = ""
        Try
            For i = 0 To Cbo_LedgerNameAmt1.Items.Count - 1
                LdgAmt1 = ""
                LdgAmt1 = LCase(Cbo_LedgerNameAmt1.Items(i).ToString)
                ' The ledger amount dropdowns have no keyword of their own. A cess amount column
                ' found here leaves them unselected, so none starts on the cess column.
                If LdgAmt1.Contains(LCase("Cess")) And LdgAmt1.Contains(LCase("Amount")) Or LdgAmt1.Contains(LCase("Cess")) And LdgAmt1.Contains(LCase("Amt")) Then
                    Cbo_LedgerNameAmt1.SelectedIndex = -1
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        ' Ledger amount 2 gets its own Try, so an error here does not stop the checks for ledger
        ' amounts 3 and 4.
        Dim LdgAmt2 As String = ""
        Try
            For i = 0 To Cbo_LedgerNameAmt2.Items.Count - 1
                LdgAmt2 = ""
                LdgAmt2 = LCase(Cbo_LedgerNameAmt2.Items(i).ToString)
                If LdgAmt2.Contains(LCase("Cess")) And LdgAmt2.Contains(LCase("Amount")) Or LdgAmt2.Contains(LCase("Cess")) And LdgAmt2.Contains(LCase("Amt")) Then
                    Cbo_LedgerNameAmt2.SelectedIndex = -1
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        Dim LdgAmt3 As String = ""
        Try
            For i = 0 To Cbo_LedgerNameAmt3.Items.Count - 1
                LdgAmt3 = ""
                LdgAmt3 = LCase(Cbo_LedgerNameAmt3.Items(i).ToString)
                If LdgAmt3.Contains(LCase("Cess")) And LdgAmt3.Contains(LCase("Amount")) Or LdgAmt3.Contains(LCase("Cess")) And LdgAmt3.Contains(LCase("Amt")) Then
                    Cbo_LedgerNameAmt3.SelectedIndex = -1
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        ' Ledger amount 4 is the last step, and the method returns after this loop.
        Dim LdgAmt4 As String = ""
        Try
            For i = 0 To Cbo_LedgerNameAmt4.Items.Count - 1
                LdgAmt4 = ""
                LdgAmt4 = LCase(Cbo_LedgerNameAmt4.Items(i).ToString)
                If LdgAmt4.Contains(LCase("Cess")) And LdgAmt4.Contains(LCase("Amount")) Or LdgAmt4.Contains(LCase("Cess")) And LdgAmt4.Contains(LCase("Amt")) Then
                    Cbo_LedgerNameAmt4.SelectedIndex = -1
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
