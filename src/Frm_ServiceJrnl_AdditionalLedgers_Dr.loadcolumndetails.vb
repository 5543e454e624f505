' Fills every amount and ledger combo box on this form with the same list of column names from
' gCFOrderFields, gives each box a shared autocomplete list, and preselects amount columns whose
' names contain a tax or discount keyword. The check box handlers for ledger rows 2 to 4 keep the
' two check boxes of a row mutually exclusive: the name check box swaps a free-text field for a
' column picker, and the amount check box disables both name controls. loadcolumndetails calls
' LoadGlobalVariables before it reads gCFOrderFields. Every list puts a placeholder at index 0, so
' a column's item index is its position in gCFOrderFields plus one.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.IO.Stream
Imports System.Data.Common
Imports System.Runtime.CompilerServices
Imports WINCER_GRD
Imports WINCER_PF
Partial Public Class Frm_ServiceJrnl_AdditionalLedgers_Dr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checking swaps the free-text ledger name for the column picker, and unchecking restores the
    ''' text box. If the amount check box was checked, clearing it fires that box's own handler,
    ''' which re-enables both name controls before this row's picker is shown.
    ''' </summary>
    Private Sub Chk_LedgerName2_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_LedgerName2.CheckedChanged
        If Chk_LedgerName2.Checked = True Then
            Chk_LedgerNameAmt2.Checked = False
            Txt_LedgerName2.Visible = False
            Cbo_LedgerName2.Visible = True
        Else
            Txt_LedgerName2.Visible = True
            Cbo_LedgerName2.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Checking disables both name controls of row 2. If the name check box was checked, unchecking
    ''' it fires its handler, which shows the text box again and hides the picker. Clearing a check
    ''' box that is already off raises no event.
    ''' </summary>
    Private Sub Chk_LedgerNameAmt2_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_LedgerNameAmt2.CheckedChanged
        If Chk_LedgerNameAmt2.Checked = True Then
            Chk_LedgerName2.Checked = False
            Txt_LedgerName2.Enabled = False
            Cbo_LedgerName2.Enabled = False
        Else
            Txt_LedgerName2.Enabled = True
            Cbo_LedgerName2.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Same mutually exclusive pairing as row 2, applied to the row 3 text box and picker.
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
    ''' Same as the row 2 amount handler: checking disables row 3's name controls and may fire the
    ''' row 3 name handler.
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
    ''' Same pairing for row 4. The two handlers call each other only when the other box was
    ''' actually checked, so they cannot loop.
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
    ''' Row 4 counterpart of the amount handler. Unchecking re-enables both name controls whichever
    ''' of them is currently visible.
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
    ''' Cancel does not keep entries: ClearAdditionalLedgerValues runs before the form is closed.
    ''' </summary>
    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        ClearAdditionalLedgerValues()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Rebuilds the items of all ten amount boxes and ten ledger boxes from gCFOrderFields, then
    ''' preselects likely amount columns by name. Combo items are cleared first, so calling it again
    ''' does not duplicate them. lst1 and MySource1 are only appended to here, never cleared.
    ''' </summary>
    Protected Sub loadcolumndetails()
        ' DropDown style lets the user type into each amount box, which the SuggestAppend
        ' autocomplete set up further down works on. Any error while setting the styles is
        ' swallowed and the method carries on. The ledger boxes' style is not set here.
        Try
            'DROP DOWN STYLE ----------------------------------------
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


        'ALL AMOUNT CLEAR ----------------------------------------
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

        'ALL LEDGERS CLEAR ----------------------------------------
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
        LoadGlobalVariables()
        'FIRST INDEX ALL AMOUNTS ----------------------------------------
        cb_CrAmt_AdLeg.Items.Add("----Select the column----")
        ' Each box gets this placeholder right after being cleared, so it is always item 0. The
        ' keyword scans below also test it, but its lowercase text contains none of their
        ' keywords, so it is never auto-selected.
        cb_IGSTAmt_AdLeg.Items.Add("----Select the column----")
        cb_SGSTAmt_AdLeg.Items.Add("----Select the column----")
        cb_discountAmt_AdLeg.Items.Add("----Select the column----")
        cb_CGSTAmt_AdLeg.Items.Add("----Select the column----")
        cb_CessAmt_AdLeg.Items.Add("----Select the column----")
        Cbo_LedgerNameAmt1.Items.Add("----Select the column----")
        Cbo_LedgerNameAmt2.Items.Add("----Select the column----")
        Cbo_LedgerNameAmt3.Items.Add("----Select the column----")
        Cbo_LedgerNameAmt4.Items.Add("----Select the column----")

        'FIRST INDEX ALL LEDGERS ----------------------------------------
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

        'NEXT INDEXES ALL AMOUNTS AND ALL LEDGERS ----------------------------------------
        For i As Integer = 0 To gCFOrderFields.Count - 1

            ' Each field name has every "#" replaced by ".", so "Bill#Amt" becomes "Bill.Amt". All
            ' twenty boxes receive the same converted names in the same order, so a given index
            ' names the same column in every box. An empty gCFOrderFields leaves each box holding
            ' only the placeholder.
            cb_GSTSales.Items.Add(gCFOrderFields(i).ToString().Replace("#", "."))
            cb_CrAmt_AdLeg.Items.Add(gCFOrderFields(i).ToString().Replace("#", "."))
            cb_IGSTAmt_AdLeg.Items.Add(gCFOrderFields(i).ToString().Replace("#", "."))
            cb_SGSTAmt_AdLeg.Items.Add(gCFOrderFields(i).ToString().Replace("#", "."))
            cb_discountAmt_AdLeg.Items.Add(gCFOrderFields(i).ToString().Replace("#", "."))
            cb_CGSTAmt_AdLeg.Items.Add(gCFOrderFields(i).ToString().Replace("#", "."))
            cb_CessAmt_AdLeg.Items.Add(gCFOrderFields(i).ToString().Replace("#", "."))
            ' lst1 collects the same converted names without the placeholder and is the only input
            ' to the autocomplete list built below.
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
            ' MySource1 is one collection object assigned to every box below, so all boxes suggest
            ' exactly the column names. If AddRange or an assignment throws, the error is
            ' swallowed and cb_GSTSales is set up again in the ledger block further down.
            MySource1.AddRange(lst1.ToArray())
            cb_GSTSales.AutoCompleteCustomSource = MySource1
            cb_GSTSales.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_GSTSales.AutoCompleteSource = AutoCompleteSource.CustomSource
        Catch
        End Try


        Try
            ' Each amount box has its own Try, so a failure on one does not stop the remaining
            ' amount boxes from getting their autocomplete settings.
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

        ' Unlike the amount boxes, all ledger boxes share one Try, so an exception on one skips
        ' the settings of every ledger box listed after it.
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

        ' Str1 is reset and reloaded for each item. Only its lowercase form is tested, so the
        ' matches below ignore letter case.
        Dim Str1 As String = ""
        Try
            ' Selects the first item whose lowercase text contains "taxable" together with
            ' "amount" or "amt". Exit For keeps the earliest match; with no match, the selection
            ' is left as it was.
            For i As Integer = 0 To cb_CrAmt_AdLeg.Items.Count - 1
                Str1 = ""
                Str1 = LCase(cb_CrAmt_AdLeg.Items(i).ToString)
                ' Both tests are substring checks, so "TAXABLE_AMT" and "Total Taxable Amt" match,
                ' while "Taxable Value" does not because it holds neither amount word.
                If (Str1.Contains(LCase("Taxable")) And Str1.Contains(LCase("Amount"))) Or (Str1.Contains(LCase("Taxable")) And Str1.Contains(LCase("Amt"))) Then
                    cb_CrAmt_AdLeg.SelectedIndex = i
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        Dim Str2 As String = ""
        Try
            ' Same scan keyed on "igst". For example, "IGST Amt" is selected, while a column
            ' containing "igst" but neither amount word is passed over.
            For i As Integer = 0 To cb_IGSTAmt_AdLeg.Items.Count - 1
                Str2 = ""
                Str2 = LCase(cb_IGSTAmt_AdLeg.Items(i).ToString)
                If (Str2.Contains(LCase("IGST")) And Str2.Contains(LCase("Amount"))) Or (Str2.Contains(LCase("IGST")) And Str2.Contains(LCase("Amt"))) Then
                    cb_IGSTAmt_AdLeg.SelectedIndex = i
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        Dim Str3 As String = ""
        Try
            ' Same scan keyed on "sgst". "SGST Amount" matches here but not in the IGST or CGST
            ' scans, since those look for different four-letter substrings.
            For i As Integer = 0 To cb_SGSTAmt_AdLeg.Items.Count - 1
                Str3 = ""
                Str3 = LCase(cb_SGSTAmt_AdLeg.Items(i).ToString)
                If (Str3.Contains(LCase("SGST")) And Str3.Contains(LCase("Amount"))) Or (Str3.Contains(LCase("SGST")) And Str3.Contains(LCase("Amt"))) Then
                    cb_SGSTAmt_AdLeg.SelectedIndex = i
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        Dim Str4 As String = ""
        Try
            ' Keyed on the whole word "discount": "Discount Amount" matches, but "Disc Amt" does
            ' not because "discount" is not a substring of it.
            For i As Integer = 0 To cb_discountAmt_AdLeg.Items.Count - 1
                Str4 = ""
                Str4 = LCase(cb_discountAmt_AdLeg.Items(i).ToString)
                If (Str4.Contains(LCase("discount")) And Str4.Contains(LCase("Amount"))) Or (Str4.Contains(LCase("discount")) And Str4.Contains(LCase("Amt"))) Then
                    cb_discountAmt_AdLeg.SelectedIndex = i
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        Dim Str5 As String = ""
        Try
            ' Same scan keyed on "cgst". With several matching columns, the one that comes first
            ' in gCFOrderFields wins.
            For i As Integer = 0 To cb_CGSTAmt_AdLeg.Items.Count - 1
                Str5 = ""
                Str5 = LCase(cb_CGSTAmt_AdLeg.Items(i).ToString)
                If (Str5.Contains(LCase("CGST")) And Str5.Contains(LCase("Amount"))) Or (Str5.Contains(LCase("CGST")) And Str5.Contains(LCase("Amt"))) Then
                    cb_CGSTAmt_AdLeg.SelectedIndex = i
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        Dim Str6 As String = ""
        Try
            ' Keyed on "cess". Any name containing those four letters counts, so "Process Amt"
            ' would also match, because "process" contains "cess".
            For i As Integer = 0 To cb_CessAmt_AdLeg.Items.Count - 1
                Str6 = ""
                Str6 = LCase(cb_CessAmt_AdLeg.Items(i).ToString)
                If (Str6.Contains(LCase("Cess")) And Str6.Contains(LCase("Amount"))) Or (Str6.Contains(LCase("Cess")) And Str6.Contains(LCase("Amt"))) Then
                    cb_CessAmt_AdLeg.SelectedIndex = i
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        ' The extra ledger amount boxes have no keyword of their own. A cess column found by the
        ' scans below leaves them unselected, so none starts on the column the cess box picks.
        Dim Str7 As String = ""
        ' A match here only decides whether to run the reset; the index i where it was found is
        ' not used. If no item contains "cess" with an amount word, the box's selection is not
        ' touched.
        Try
            For i As Integer = 0 To Cbo_LedgerNameAmt1.Items.Count - 1
                Str7 = ""
                Str7 = LCase(Cbo_LedgerNameAmt1.Items(i).ToString)
                If (Str7.Contains(LCase("Cess")) And Str7.Contains(LCase("Amount"))) Or (Str7.Contains(LCase("Cess")) And Str7.Contains(LCase("Amt"))) Then
                    ' Setting SelectedIndex to -1 leaves the text area without a chosen item.
                    Cbo_LedgerNameAmt1.SelectedIndex = -1
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        Dim Str8 As String = ""
        Try
            ' Same reset for the second extra ledger amount box, using the same "cess" plus
            ' "amount" or "amt" test.
            For i As Integer = 0 To Cbo_LedgerNameAmt2.Items.Count - 1
                Str8 = ""
                Str8 = LCase(Cbo_LedgerNameAmt2.Items(i).ToString)
                If (Str8.Contains(LCase("Cess")) And Str8.Contains(LCase("Amount"))) Or (Str8.Contains(LCase("Cess")) And Str8.Contains(LCase("Amt"))) Then
                    Cbo_LedgerNameAmt2.SelectedIndex = -1
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        Dim Str9 As String = ""
        Try
            ' Same reset for the third extra ledger amount box. Its items equal the cess box's
            ' items, so it matches exactly when the cess scan found something.
            For i As Integer = 0 To Cbo_LedgerNameAmt3.Items.Count - 1
                Str9 = ""
                Str9 = LCase(Cbo_LedgerNameAmt3.Items(i).ToString)
                If (Str9.Contains(LCase("Cess")) And Str9.Contains(LCase("Amount"))) Or (Str9.Contains(LCase("Cess")) And Str9.Contains(LCase("Amt"))) Then
                    Cbo_LedgerNameAmt3.SelectedIndex = -1
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

        Dim Str10 As String = ""
        Try
            ' Same reset for the fourth extra ledger amount box. Any exception in this loop is
            ' swallowed and ends the method quietly.
            For i As Integer = 0 To Cbo_LedgerNameAmt4.Items.Count - 1
                Str10 = ""
                Str10 = LCase(Cbo_LedgerNameAmt4.Items(i).ToString)
                If (Str10.Contains(LCase("Cess")) And Str10.Contains(LCase("Amount"))) Or (Str10.Contains(LCase("Cess")) And Str10.Contains(LCase("Amt"))) Then
                    Cbo_LedgerNameAmt4.SelectedIndex = -1
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try

    End Sub


End Class
