' Fills the twenty column pickers on this form from the global column list and links up four rows
' of ledger controls. loadcolumndetails clears each picker and puts a placeholder first. It then
' adds every name from gCFOrderFields, attaches one shared autocomplete collection, and preselects
' the tax and discount amount pickers by keyword. Each of the four ledger rows has two check boxes
' that uncheck each other. One check box switches the row between a text box and a combo box, and
' the other disables both. Cancel clears the additional ledger values before closing.
Partial Public Class Frm_ServiceJrnl_AdditionalLedgers_Cr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Row 1 amount option. Checking it unchecks the row's name option and disables the text box
    ''' and the combo box, so neither can be edited while it is on. Unchecking re-enables both but
    ''' leaves whichever one is visible as it was.
    ''' </summary>
    Private Sub Chk_LedgerNameAmt1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_LedgerNameAmt1.CheckedChanged
        If Chk_LedgerNameAmt1.Checked = True Then
            ' If Chk_LedgerName1 was checked, this assignment raises its CheckedChanged event
            ' before the two lines below run, so anything that handler changes happens first.
            Chk_LedgerName1.Checked = False
            Txt_LedgerName1.Enabled = False
            Cbo_LedgerName1.Enabled = False
        Else
            Txt_LedgerName1.Enabled = True
            Cbo_LedgerName1.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Switches row 2 between free text and a column pick. Checked shows the combo box and hides
    ''' the text box, and unchecked does the reverse. Enabled state is left to the amount option's
    ''' handler.
    ''' </summary>
    Private Sub Chk_LedgerName2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_LedgerName2.CheckedChanged
        If Chk_LedgerName2.Checked = True Then
            ' If Chk_LedgerNameAmt2 was checked, this line runs its Else branch first, which
            ' re-enables both controls. The visibility swap below then follows, so row 2 ends
            ' enabled with the combo box showing.
            Chk_LedgerNameAmt2.Checked = False
            Txt_LedgerName2.Visible = False
            Cbo_LedgerName2.Visible = True
        Else
            Txt_LedgerName2.Visible = True
            Cbo_LedgerName2.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Row 2 amount option. It is the counterpart of the row 2 name handler, and the two check
    ''' boxes can never both stay checked.
    ''' </summary>
    Private Sub Chk_LedgerNameAmt2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_LedgerNameAmt2.CheckedChanged
        If Chk_LedgerNameAmt2.Checked = True Then
            ' Trace: if Chk_LedgerName2 was checked, its Else branch runs here and makes the text
            ' box visible and the combo box hidden. The next two lines then disable both, so row 2
            ' ends showing a disabled text box.
            Chk_LedgerName2.Checked = False
            Txt_LedgerName2.Enabled = False
            Cbo_LedgerName2.Enabled = False
        Else
            Txt_LedgerName2.Enabled = True
            Cbo_LedgerName2.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Row 3 name option. It follows the same visibility rule and the same event chain with
    ''' Chk_LedgerNameAmt3 as row 2.
    ''' </summary>
    Private Sub Chk_LedgerName3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_LedgerName3.CheckedChanged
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
    ''' Row 3 amount option. Unchecking Chk_LedgerName3 here first runs that handler's Else branch,
    ''' and then both row 3 controls are disabled.
    ''' </summary>
    Private Sub Chk_LedgerNameAmt3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_LedgerNameAmt3.CheckedChanged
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
    ''' Row 4 name option. Checked shows the combo box, and unchecked shows the text box.
    ''' </summary>
    Private Sub Chk_LedgerName4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_LedgerName4.CheckedChanged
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
    ''' Row 4 amount option. It disables both row 4 controls after Chk_LedgerName4 has been
    ''' unchecked and its handler has run.
    ''' </summary>
    Private Sub Chk_LedgerNameAmt4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_LedgerNameAmt4.CheckedChanged
        If Chk_LedgerNameAmt4.Checked = True Then
            Chk_LedgerName4.Checked = False
            Txt_LedgerName4.Enabled = False
            Cbo_LedgerName4.Enabled = False
        Else
            Txt_LedgerName4.Enabled = True
            Cbo_LedgerName4.Enabled = True
        End If
    End Sub
    Private Sub Btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Cancel.Click
        ' Clearing runs while the form and its controls are still open, before Close.
        ClearAdditionalLedgerValues()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Rebuilds every picker in a fixed order: style, clear, placeholder, column names,
    ''' autocomplete, then keyword preselection. The preselection scans depend on the lists being
    ''' filled first and on the clear having reset each selection.
    ''' </summary>
    Protected Sub loadcolumndetails()
        ' DropDown style lets the user type into these amount pickers, and the typed text is what
        ' autocomplete matches against. All ten assignments share one Try, so if one throws, the
        ' rest of this block is skipped and the method carries on.
        Try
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
        ' Clearing makes each call rebuild the lists rather than add to them. It also leaves each
        ' picker with no selection, which is the state kept when a later keyword scan finds
        ' nothing.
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

        ' gCFOrderFields is read in the loop below, so this call has to come before it.
        LoadGlobalVariables()
        ' The placeholder takes index 0 in every picker, so gCFOrderFields(k) ends up at index
        ' k+1. For example, gCFOrderFields(0) becomes item 1.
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

        ' Every field is turned into text with each "#" replaced by ".", so "Tax#Amt" is listed as
        ' "Tax.Amt". All twenty pickers get the same names in the same order, so a given index
        ' means the same column in each. With an empty gCFOrderFields, every picker holds only the
        ' placeholder.
        For i As Integer = 0 To gCFOrderFields.Count - 1
            cb_GSTSales.Items.Add(gCFOrderFields(i).ToString().Replace("#", "."))
            cb_CrAmt_AdLeg.Items.Add(gCFOrderFields(i).ToString().Replace("#", "."))
            cb_IGSTAmt_AdLeg.Items.Add(gCFOrderFields(i).ToString().Replace("#", "."))
            cb_SGSTAmt_AdLeg.Items.Add(gCFOrderFields(i).ToString().Replace("#", "."))
            cb_discountAmt_AdLeg.Items.Add(gCFOrderFields(i).ToString().Replace("#", "."))
            cb_CGSTAmt_AdLeg.Items.Add(gCFOrderFields(i).ToString().Replace("#", "."))
            cb_CessAmt_AdLeg.Items.Add(gCFOrderFields(i).ToString().Replace("#", "."))
            ' lst1 gets the same converted names but not the placeholder, so autocomplete never
            ' suggests the placeholder text.
            lst1.Add(gCFOrderFields(i).ToString().Replace("#", "."))

            cb_IGSTLedger.Items.Add(gCFOrderFields(i).ToString().Replace("#", "."))
            cb_CGSTLedger.Items.Add(gCFOrderFields(i).ToString().Replace("#", "."))
            cb_SGSTLedger.Items.Add(gCFOrderFields(i).ToString().Replace("#", "."))
            cb_CessLedger.Items.Add(gCFOrderFields(i).ToString().Replace("#", "."))
            cb_discountLedger.Items.Add(gCFOrderFields(i).ToString().Replace("#", "."))
            Cbo_LedgerName1.Items.Add(gCFOrderFields(i).ToString().Replace("#", "."))
            Cbo_LedgerName2.Items.Add(gCFOrderFields(i).ToString().Replace("#", "."))
            Cbo_LedgerName3.Items.Add(gCFOrderFields(i).ToString().Replace("#", "."))
            Cbo_LedgerName4.Items.Add(gCFOrderFields(i).ToString().Replace("#", "."))
            Cbo_LedgerNameAmt1.Items.Add(gCFOrderFields(i).ToString().Replace("#", "."))
            Cbo_LedgerNameAmt2.Items.Add(gCFOrderFields(i).ToString().Replace("#", "."))
            Cbo_LedgerNameAmt3.Items.Add(gCFOrderFields(i).ToString().Replace("#", "."))
            Cbo_LedgerNameAmt4.Items.Add(gCFOrderFields(i).ToString().Replace("#", "."))
        Next
        Try
            ' MySource1 is a single collection that is assigned to every picker below, so all of
            ' them suggest from the same names.
            MySource1.AddRange(lst1.ToArray())
            cb_GSTSales.AutoCompleteCustomSource = MySource1
            cb_GSTSales.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_GSTSales.AutoCompleteSource = AutoCompleteSource.CustomSource
        Catch ex As Exception

        End Try

        ' Each amount picker has its own Try, so a failure while setting up one picker does not
        ' stop autocomplete on the others.
        Try
            cb_CrAmt_AdLeg.AutoCompleteCustomSource = MySource1
            cb_CrAmt_AdLeg.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CrAmt_AdLeg.AutoCompleteSource = AutoCompleteSource.CustomSource
        Catch ex As Exception
            Exit Try
        End Try
        Try
            cb_IGSTAmt_AdLeg.AutoCompleteCustomSource = MySource1
            cb_IGSTAmt_AdLeg.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_IGSTAmt_AdLeg.AutoCompleteSource = AutoCompleteSource.CustomSource
        Catch ex As Exception
            Exit Try
        End Try
        Try
            cb_SGSTAmt_AdLeg.AutoCompleteCustomSource = MySource1
            cb_SGSTAmt_AdLeg.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_SGSTAmt_AdLeg.AutoCompleteSource = AutoCompleteSource.CustomSource
        Catch ex As Exception
            Exit Try
        End Try
        Try
            cb_discountAmt_AdLeg.AutoCompleteCustomSource = MySource1
            cb_discountAmt_AdLeg.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_discountAmt_AdLeg.AutoCompleteSource = AutoCompleteSource.CustomSource
        Catch ex As Exception
            Exit Try
        End Try

        Try
            cb_CGSTAmt_AdLeg.AutoCompleteCustomSource = MySource1
            cb_CGSTAmt_AdLeg.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CGSTAmt_AdLeg.AutoCompleteSource = AutoCompleteSource.CustomSource
        Catch ex As Exception
            Exit Try
        End Try
        Try
            cb_CessAmt_AdLeg.AutoCompleteCustomSource = MySource1
            cb_CessAmt_AdLeg.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CessAmt_AdLeg.AutoCompleteSource = AutoCompleteSource.CustomSource
        Catch ex As Exception
            Exit Try
        End Try

        Try
            Cbo_LedgerNameAmt1.AutoCompleteCustomSource = MySource1
            Cbo_LedgerNameAmt1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            Cbo_LedgerNameAmt1.AutoCompleteSource = AutoCompleteSource.CustomSource
        Catch ex As Exception
            Exit Try
        End Try
        Try
            Cbo_LedgerNameAmt2.AutoCompleteCustomSource = MySource1
            Cbo_LedgerNameAmt2.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            Cbo_LedgerNameAmt2.AutoCompleteSource = AutoCompleteSource.CustomSource
        Catch ex As Exception
            Exit Try
        End Try
        Try
            Cbo_LedgerNameAmt3.AutoCompleteCustomSource = MySource1
            Cbo_LedgerNameAmt3.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            Cbo_LedgerNameAmt3.AutoCompleteSource = AutoCompleteSource.CustomSource
        Catch ex As Exception
            Exit Try
        End Try
        Try
            Cbo_LedgerNameAmt4.AutoCompleteCustomSource = MySource1
            Cbo_LedgerNameAmt4.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            Cbo_LedgerNameAmt4.AutoCompleteSource = AutoCompleteSource.CustomSource
        Catch ex As Exception
            Exit Try
        End Try

        ' The ten name pickers share one Try, so an exception on any of them leaves the pickers
        ' after it in this block without autocomplete.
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

        ' Selects the first item whose lowercased text contains "taxable" together with "amount"
        ' or "amt". LCase on both sides makes the test case-insensitive. "Taxable Amount" at index
        ' 3 gives SelectedIndex 3, while the placeholder never matches. With no match, the picker
        ' keeps the empty selection left by the clear.
        Dim taxableText As String = ""
        Try
            For iBind As Integer = 0 To cb_CrAmt_AdLeg.Items.Count - 1
                taxableText = ""
                taxableText = LCase(cb_CrAmt_AdLeg.Items(iBind).ToString())
                ' "amt" is not a substring of "amount", so the two clauses catch two different
                ' spellings. Exit For keeps the earliest match when several columns qualify.
                If (taxableText.Contains(LCase("Taxable")) And taxableText.Contains(LCase("Amount"))) Or (taxableText.Contains(LCase("Taxable")) And taxableText.Contains(LCase("Amt"))) Then
                    cb_CrAmt_AdLeg.SelectedIndex = iBind
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        ' Same scan with "igst". Columns named with "cgst" or "sgst" do not contain "igst", so
        ' "CGST Amt" is skipped here and "IGST Amt" is picked.
        Dim igstText As String = ""
        Try
            For iBind As Integer = 0 To cb_IGSTAmt_AdLeg.Items.Count - 1
                igstText = ""
                igstText = LCase(cb_IGSTAmt_AdLeg.Items(iBind).ToString())
                If (igstText.Contains(LCase("IGST")) And igstText.Contains(LCase("Amount"))) Or (igstText.Contains(LCase("IGST")) And igstText.Contains(LCase("Amt"))) Then
                    cb_IGSTAmt_AdLeg.SelectedIndex = iBind
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        ' Same scan with "sgst", for example "SGST Amount". IGST and CGST columns do not contain
        ' that text.
        Dim sgstText As String = ""
        Try
            For iBind As Integer = 0 To cb_SGSTAmt_AdLeg.Items.Count - 1
                sgstText = ""
                sgstText = LCase(cb_SGSTAmt_AdLeg.Items(iBind).ToString())
                If (sgstText.Contains(LCase("SGST")) And sgstText.Contains(LCase("Amount"))) Or (sgstText.Contains(LCase("SGST")) And sgstText.Contains(LCase("Amt"))) Then
                    cb_SGSTAmt_AdLeg.SelectedIndex = iBind
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        ' Same scan with "discount", for example "Discount Amt". A column named only "Discount"
        ' does not match, because it has neither "amount" nor "amt".
        Dim discountText As String = ""
        Try
            For iBind As Integer = 0 To cb_discountAmt_AdLeg.Items.Count - 1
                discountText = ""
                discountText = LCase(cb_discountAmt_AdLeg.Items(iBind).ToString())
                If (discountText.Contains(LCase("discount")) And discountText.Contains(LCase("Amount"))) Or (discountText.Contains(LCase("discount")) And discountText.Contains(LCase("Amt"))) Then
                    cb_discountAmt_AdLeg.SelectedIndex = iBind
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        ' Same scan with "cgst". The first column that also holds "amount" or "amt" is selected.
        Dim cgstText As String = ""
        Try
            For iBind As Integer = 0 To cb_CGSTAmt_AdLeg.Items.Count - 1
                cgstText = ""
                cgstText = LCase(cb_CGSTAmt_AdLeg.Items(iBind).ToString())
                If (cgstText.Contains(LCase("CGST")) And cgstText.Contains(LCase("Amount"))) Or (cgstText.Contains(LCase("CGST")) And cgstText.Contains(LCase("Amt"))) Then
                    cb_CGSTAmt_AdLeg.SelectedIndex = iBind
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        ' Same scan with "cess". If both "Cess Amount" and "Cess Amt" are present, the one with
        ' the lower index is selected.
        Dim cessText As String = ""
        Try
            For iBind As Integer = 0 To cb_CessAmt_AdLeg.Items.Count - 1
                cessText = ""
                cessText = LCase(cb_CessAmt_AdLeg.Items(iBind).ToString())
                If (cessText.Contains(LCase("Cess")) And cessText.Contains(LCase("Amount"))) Or (cessText.Contains(LCase("Cess")) And cessText.Contains(LCase("Amt"))) Then
                    cb_CessAmt_AdLeg.SelectedIndex = iBind
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        ' The four extra amount pickers have no keyword of their own. A cess column found by the
        ' scans below leaves them unselected, so none starts on the column the cess picker picks.
        Dim ledgerAmt1Text As String = ""
        ' The match test is the same as the cess picker's. On a match, this scan sets no index and
        ' stops at the first cess item.
        Try
            For iBind As Integer = 0 To Cbo_LedgerNameAmt1.Items.Count - 1
                ledgerAmt1Text = ""
                ledgerAmt1Text = LCase(Cbo_LedgerNameAmt1.Items(iBind).ToString())
                If (ledgerAmt1Text.Contains(LCase("Cess")) And ledgerAmt1Text.Contains(LCase("Amount"))) Or (ledgerAmt1Text.Contains(LCase("Cess")) And ledgerAmt1Text.Contains(LCase("Amt"))) Then
                    ' Setting -1 leaves the picker with nothing selected. If there is no match,
                    ' the loop just ends and the selection stays as the clear left it.
                    Cbo_LedgerNameAmt1.SelectedIndex = -1
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        ' Row 2 amount picker. It uses the same cess test and leaves the picker unselected.
        Dim ledgerAmt2Text As String = ""
        Try
            For iBind As Integer = 0 To Cbo_LedgerNameAmt2.Items.Count - 1
                ledgerAmt2Text = ""
                ledgerAmt2Text = LCase(Cbo_LedgerNameAmt2.Items(iBind).ToString())
                If (ledgerAmt2Text.Contains(LCase("Cess")) And ledgerAmt2Text.Contains(LCase("Amount"))) Or (ledgerAmt2Text.Contains(LCase("Cess")) And ledgerAmt2Text.Contains(LCase("Amt"))) Then
                    Cbo_LedgerNameAmt2.SelectedIndex = -1
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        ' Row 3 amount picker. It uses the same cess test and leaves the picker unselected.
        Dim ledgerAmt3Text As String = ""
        Try
            For iBind As Integer = 0 To Cbo_LedgerNameAmt3.Items.Count - 1
                ledgerAmt3Text = ""
                ledgerAmt3Text = LCase(Cbo_LedgerNameAmt3.Items(iBind).ToString())
                If (ledgerAmt3Text.Contains(LCase("Cess")) And ledgerAmt3Text.Contains(LCase("Amount"))) Or (ledgerAmt3Text.Contains(LCase("Cess")) And ledgerAmt3Text.Contains(LCase("Amt"))) Then
                    Cbo_LedgerNameAmt3.SelectedIndex = -1
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        ' Row 4 amount picker. It uses the same cess test and leaves the picker unselected.
        Dim ledgerAmt4Text As String = ""
        Try
            For iBind As Integer = 0 To Cbo_LedgerNameAmt4.Items.Count - 1
                ledgerAmt4Text = ""
                ledgerAmt4Text = LCase(Cbo_LedgerNameAmt4.Items(iBind).ToString())
                If (ledgerAmt4Text.Contains(LCase("Cess")) And ledgerAmt4Text.Contains(LCase("Amount"))) Or (ledgerAmt4Text.Contains(LCase("Cess")) And ledgerAmt4Text.Contains(LCase("Amt"))) Then
                    Cbo_LedgerNameAmt4.SelectedIndex = -1
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
End Class
