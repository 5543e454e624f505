' Handles the OK button of a dialog that ties up to ten ledger slots each to an amount column, a
' cr/dr side and a ledger name. There are six slots built on the cb_/txt_/chk_ controls (GST
' sales, IGST, CGST, SGST, cess, discount) and four extra slots built on the numbered
' Cbo_/Txt_/Chk_ controls. The click runs in a fixed order: copy dropdown names into hidden text
' boxes, record the chosen amount columns, run three duplicate checks and a required-name check,
' then write every slot's values and close. A failed check marks one control through
' ErrorProvider1 and returns with the dialog still open, so the slot variables and btnAddDr keep
' their earlier values. Ary_RoundOff4ServiceJVs, however, has already been rebuilt by then. All
' results go into variables declared outside this method, not into the form's controls.
Imports T_CAAT.GlobalVariable1

Partial Public Class Frm_ServiceJrnl_AdditionalLedgers_Dr
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Each slot reads a fixed group of controls: an amount combo, a ledger combo, a text box, an
    ''' option check box that picks the ledger combo, a header check box that picks the amount
    ''' column's header, and a Cr/Dr radio pair. Slots 1–6 use cb_*Amt_AdLeg, cb_*Ledger, txt_* and
    ''' the chk_ boxes. Slots 7–10 use the controls numbered 1–4, so ledgerName7 comes from
    ''' Cbo_LedgerName1 and LedgerAmount10 from Cbo_LedgerNameAmt4.
    ''' </summary>
    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        ' Once the ledgers are read from the package, Load hides the text boxes. The ledgers
        ' picked in the dropdowns then stand as the typed names for the checks and the slots.
        If ConnectTally_Status = "Yes" AndAlso Not txt_GSTSales.Visible Then
            ' Text is copied rather than SelectedItem, so whatever the combo shows becomes the
            ' text box value, the placeholder entry included. The copy runs on every click in this
            ' case, so anything left in a hidden text box is overwritten first.
            txt_GSTSales.Text = cb_GSTSales.Text : txt_IGSTLedger.Text = cb_IGSTLedger.Text
            txt_CGSTLedger.Text = cb_CGSTLedger.Text : txt_SGSTLedger.Text = cb_SGSTLedger.Text
            txt_CessLedger.Text = cb_CessLedger.Text : txt_DiscountLedger.Text = cb_discountLedger.Text
            ' Txt_LedgerNameN pairs with the ledger combos Cbo_LedgerNameN of the extra slots, not
            ' with the amount combos Cbo_LedgerNameAmtN.
            Txt_LedgerName1.Text = Cbo_LedgerName1.Text : Txt_LedgerName2.Text = Cbo_LedgerName2.Text
            Txt_LedgerName3.Text = Cbo_LedgerName3.Text : Txt_LedgerName4.Text = Cbo_LedgerName4.Text
        End If
        ' This block only builds Ary_RoundOff4ServiceJVs and never stops the click. Because it
        ' runs before any check, the list is replaced even when a later check fails and the dialog
        ' stays open.
        Try

            ' The list is emptied first so that columns from an earlier click do not pile up; it
            ' always reflects only the current selections.
            Ary_RoundOff4ServiceJVs.Clear()

            ' Entries are added in this order: the six amount columns, then the four extra
            ' ledger amount combos. A combo with no selection or with empty text is skipped;
            ' the placeholder text is added like any column. The combos after a skipped one
            ' are still added.
            If Convert.ToString(cb_CrAmt_AdLeg.SelectedItem) = "" Then
            Else
                ' Example: the first combo holds "Taxable", the second has no selection and the
                ' third holds "CGST Amt". The list ends as ("Taxable", "CGST Amt"), so list
                ' positions do not line up with slot numbers.
                Ary_RoundOff4ServiceJVs.Add(cb_CrAmt_AdLeg.SelectedItem.ToString)
            End If

            If Convert.ToString(cb_IGSTAmt_AdLeg.SelectedItem) = "" Then
            Else
                Ary_RoundOff4ServiceJVs.Add(cb_IGSTAmt_AdLeg.SelectedItem.ToString)
            End If

            If Convert.ToString(cb_CGSTAmt_AdLeg.SelectedItem) = "" Then
            Else
                Ary_RoundOff4ServiceJVs.Add(cb_CGSTAmt_AdLeg.SelectedItem.ToString)
            End If

            If Convert.ToString(cb_SGSTAmt_AdLeg.SelectedItem) = "" Then
            Else
                Ary_RoundOff4ServiceJVs.Add(cb_SGSTAmt_AdLeg.SelectedItem.ToString)
            End If

            If Convert.ToString(cb_CessAmt_AdLeg.SelectedItem) = "" Then
            Else
                Ary_RoundOff4ServiceJVs.Add(cb_CessAmt_AdLeg.SelectedItem.ToString)
            End If

            If Convert.ToString(cb_discountAmt_AdLeg.SelectedItem) = "" Then
            Else
                Ary_RoundOff4ServiceJVs.Add(cb_discountAmt_AdLeg.SelectedItem.ToString)
            End If

            If Convert.ToString(Cbo_LedgerNameAmt1.SelectedItem) = "" Then
            Else
                Ary_RoundOff4ServiceJVs.Add(Cbo_LedgerNameAmt1.SelectedItem.ToString)
            End If

            If Convert.ToString(Cbo_LedgerNameAmt2.SelectedItem) = "" Then
            Else
                Ary_RoundOff4ServiceJVs.Add(Cbo_LedgerNameAmt2.SelectedItem.ToString)
            End If

            If Convert.ToString(Cbo_LedgerNameAmt3.SelectedItem) = "" Then
            Else
                Ary_RoundOff4ServiceJVs.Add(Cbo_LedgerNameAmt3.SelectedItem.ToString)
            End If

            If Convert.ToString(Cbo_LedgerNameAmt4.SelectedItem) = "" Then
            Else
                Ary_RoundOff4ServiceJVs.Add(Cbo_LedgerNameAmt4.SelectedItem.ToString)
            End If


        Catch ex As Exception

        End Try

        ' Clearing here removes icons left by an earlier failed click. Every check below sets one
        ' error and returns at once, so after this click at most one control is marked.
        ErrorProvider1.Clear()


        ' First duplicate check: no two slots may use the same amount column. Ary_LedgersDr is
        ' local to this block and collects the columns seen so far in slot order, so the error
        ' lands on the later of two clashing combos. Example: cb_CrAmt_AdLeg and
        ' Cbo_LedgerNameAmt2 both hold "Amount". Slots 1–7 pass and Cbo_LedgerNameAmt2 is marked.
        Try
            Dim Ary_LedgersDr As New ArrayList
            ' Each combo sits in its own Try. With no selection, SelectedItem is Nothing and
            ' ToString on it throws, so the empty Catch skips that combo and the check goes on
            ' with the next one.
            Try
                Dim val As String = cb_CrAmt_AdLeg.SelectedItem.ToString
                ' The placeholder is left out of the clash test, so any number of slots may stay
                ' on it. It is still added to the list, but that is harmless because it is never
                ' looked for. ArrayList.Contains compares strings with Equals, so matching is
                ' exact and case-sensitive: "Amount" and "amount" do not clash.
                If val <> "----Select the column----" AndAlso Ary_LedgersDr.Contains(val) Then
                    ErrorProvider1.SetError(cb_CrAmt_AdLeg, "Selected specific amount column for ledgernames already exist")
                    ' Returning here skips the name checks and the writing of slot values, so
                    ' nothing from this click is stored apart from Ary_RoundOff4ServiceJVs.
                    Exit Sub
                Else
                    Ary_LedgersDr.Add(cb_CrAmt_AdLeg.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try

            Try
                Dim val As String = cb_IGSTAmt_AdLeg.SelectedItem.ToString
                If val <> "----Select the column----" AndAlso Ary_LedgersDr.Contains(val) Then
                    ErrorProvider1.SetError(cb_IGSTAmt_AdLeg, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    Ary_LedgersDr.Add(cb_IGSTAmt_AdLeg.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try

            Try
                Dim val As String = cb_CGSTAmt_AdLeg.SelectedItem.ToString
                If val <> "----Select the column----" AndAlso Ary_LedgersDr.Contains(val) Then
                    ErrorProvider1.SetError(cb_CGSTAmt_AdLeg, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    Ary_LedgersDr.Add(cb_CGSTAmt_AdLeg.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try

            Try
                Dim val As String = cb_SGSTAmt_AdLeg.SelectedItem.ToString
                If val <> "----Select the column----" AndAlso Ary_LedgersDr.Contains(val) Then
                    ErrorProvider1.SetError(cb_SGSTAmt_AdLeg, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    Ary_LedgersDr.Add(cb_SGSTAmt_AdLeg.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try

            Try
                Dim val As String = cb_CessAmt_AdLeg.SelectedItem.ToString
                If val <> "----Select the column----" AndAlso Ary_LedgersDr.Contains(val) Then
                    ErrorProvider1.SetError(cb_CessAmt_AdLeg, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    Ary_LedgersDr.Add(cb_CessAmt_AdLeg.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try

            Try
                Dim val As String = cb_discountAmt_AdLeg.SelectedItem.ToString
                If val <> "----Select the column----" AndAlso Ary_LedgersDr.Contains(val) Then
                    ErrorProvider1.SetError(cb_discountAmt_AdLeg, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    Ary_LedgersDr.Add(cb_discountAmt_AdLeg.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try

            ' The extra slots' amount combos share the same list as the six combos above. An extra
            ' slot therefore cannot reuse, for example, the column already chosen for the IGST
            ' amount.
            Try
                Dim val As String = Cbo_LedgerNameAmt1.SelectedItem.ToString
                If val <> "----Select the column----" AndAlso Ary_LedgersDr.Contains(val) Then
                    ErrorProvider1.SetError(Cbo_LedgerNameAmt1, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    Ary_LedgersDr.Add(Cbo_LedgerNameAmt1.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try

            Try
                Dim val As String = Cbo_LedgerNameAmt2.SelectedItem.ToString
                If val <> "----Select the column----" AndAlso Ary_LedgersDr.Contains(val) Then
                    ErrorProvider1.SetError(Cbo_LedgerNameAmt2, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    Ary_LedgersDr.Add(Cbo_LedgerNameAmt2.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try

            Try
                Dim val As String = Cbo_LedgerNameAmt3.SelectedItem.ToString
                If val <> "----Select the column----" AndAlso Ary_LedgersDr.Contains(val) Then
                    ErrorProvider1.SetError(Cbo_LedgerNameAmt3, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    Ary_LedgersDr.Add(Cbo_LedgerNameAmt3.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try

            Try
                Dim val As String = Cbo_LedgerNameAmt4.SelectedItem.ToString
                If val <> "----Select the column----" AndAlso Ary_LedgersDr.Contains(val) Then
                    ErrorProvider1.SetError(Cbo_LedgerNameAmt4, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    Ary_LedgersDr.Add(Cbo_LedgerNameAmt4.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try


        Catch ex As Exception

        End Try

        ' Second duplicate check: the ledger combos of all ten slots must name different ledgers.
        ' It uses the same placeholder exception, per-combo Try and later-one-is-marked order as
        ' the amount check. A fresh Ary_LedgersDr is used, so a ledger name may equal an amount
        ' column name without clashing.
        Try
            Dim Ary_LedgersDr As New ArrayList
            Try
                ' Every ledger combo is compared whatever its slot's option box says. A leftover
                ' selection in a slot that takes its name from the header or text box can still
                ' stop the click.
                Dim val As String = cb_GSTSales.SelectedItem.ToString
                If val <> "----Select the column----" AndAlso Ary_LedgersDr.Contains(val) Then
                    ErrorProvider1.SetError(cb_GSTSales, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    Ary_LedgersDr.Add(cb_GSTSales.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try


            ' Example: cb_GSTSales and cb_IGSTLedger both set to "Tax Ledger" marks cb_IGSTLedger,
            ' because cb_GSTSales was recorded first.
            Try
                Dim val As String = cb_IGSTLedger.SelectedItem.ToString
                If val <> "----Select the column----" AndAlso Ary_LedgersDr.Contains(val) Then
                    ErrorProvider1.SetError(cb_IGSTLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    Ary_LedgersDr.Add(cb_IGSTLedger.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try


            Try
                Dim val As String = cb_CGSTLedger.SelectedItem.ToString
                If val <> "----Select the column----" AndAlso Ary_LedgersDr.Contains(val) Then
                    ErrorProvider1.SetError(cb_CGSTLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    Ary_LedgersDr.Add(cb_CGSTLedger.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try


            Try
                Dim val As String = cb_SGSTLedger.SelectedItem.ToString
                If val <> "----Select the column----" AndAlso Ary_LedgersDr.Contains(val) Then
                    ErrorProvider1.SetError(cb_SGSTLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    Ary_LedgersDr.Add(cb_SGSTLedger.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try

            Try
                Dim val As String = cb_CessLedger.SelectedItem.ToString
                If val <> "----Select the column----" AndAlso Ary_LedgersDr.Contains(val) Then
                    ErrorProvider1.SetError(cb_CessLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    Ary_LedgersDr.Add(cb_CessLedger.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try

            Try
                Dim val As String = cb_discountLedger.SelectedItem.ToString
                If val <> "----Select the column----" AndAlso Ary_LedgersDr.Contains(val) Then
                    ErrorProvider1.SetError(cb_discountLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    Ary_LedgersDr.Add(cb_discountLedger.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try

            ' Cbo_LedgerName1–4 are the ledger combos of slots 7–10. They are compared with the
            ' six ledger combos above as well as with each other.
            Try
                Dim val As String = Cbo_LedgerName1.SelectedItem.ToString
                If val <> "----Select the column----" AndAlso Ary_LedgersDr.Contains(val) Then
                    ErrorProvider1.SetError(Cbo_LedgerName1, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    Ary_LedgersDr.Add(Cbo_LedgerName1.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try

            Try
                Dim val As String = Cbo_LedgerName2.SelectedItem.ToString
                If val <> "----Select the column----" AndAlso Ary_LedgersDr.Contains(val) Then
                    ErrorProvider1.SetError(Cbo_LedgerName2, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    Ary_LedgersDr.Add(Cbo_LedgerName2.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try


            Try
                Dim val As String = Cbo_LedgerName3.SelectedItem.ToString
                If val <> "----Select the column----" AndAlso Ary_LedgersDr.Contains(val) Then
                    ErrorProvider1.SetError(Cbo_LedgerName3, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    Ary_LedgersDr.Add(Cbo_LedgerName3.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try


            Try
                Dim val As String = Cbo_LedgerName4.SelectedItem.ToString
                If val <> "----Select the column----" AndAlso Ary_LedgersDr.Contains(val) Then
                    ErrorProvider1.SetError(Cbo_LedgerName4, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    Ary_LedgersDr.Add(Cbo_LedgerName4.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try


        ' Third duplicate check: the ten text boxes must hold different names. When the copy at
        ' the top has run, these boxes hold the ledger combos' texts, so those choices are
        ' compared again here as plain text. This check has no placeholder exception.
        Try
            Dim Ary_LedgersDr As New ArrayList

            ' The lookup runs before the blank test. Blanks are never added, so a blank box is
            ' never found and never clashes with another blank box.
            Try
                Dim val As String = txt_GSTSales.Text
                ' The raw text is compared while only the blank test trims it, so "Output CGST"
                ' and "Output CGST " do not clash. Example: txt_CGSTLedger and Txt_LedgerName2
                ' both holding "Output CGST" marks Txt_LedgerName2.
                If Ary_LedgersDr.Contains(val) Then
                    ErrorProvider1.SetError(txt_GSTSales, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    ' Text of spaces only counts as empty and is not recorded, so any number of
                    ' slots may be left blank.
                    If Trim(txt_GSTSales.Text) = "" Then
                    Else
                        Ary_LedgersDr.Add(txt_GSTSales.Text)
                    End If
                End If
            Catch ex As Exception

            End Try


            Try
                Dim val As String = txt_IGSTLedger.Text
                If Ary_LedgersDr.Contains(val) Then
                    ErrorProvider1.SetError(txt_IGSTLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else

                    If Trim(txt_IGSTLedger.Text) = "" Then
                    Else
                        Ary_LedgersDr.Add(txt_IGSTLedger.Text)
                    End If
                End If
            Catch ex As Exception

            End Try


            Try
                Dim val As String = txt_CGSTLedger.Text
                If Ary_LedgersDr.Contains(val) Then
                    ErrorProvider1.SetError(txt_CGSTLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else

                    If Trim(txt_CGSTLedger.Text) = "" Then
                    Else
                        Ary_LedgersDr.Add(txt_CGSTLedger.Text)
                    End If
                End If
            Catch ex As Exception

            End Try


            Try
                Dim val As String = txt_SGSTLedger.Text
                If Ary_LedgersDr.Contains(val) Then
                    ErrorProvider1.SetError(txt_SGSTLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else

                    If Trim(txt_SGSTLedger.Text) = "" Then
                    Else
                        Ary_LedgersDr.Add(txt_SGSTLedger.Text)
                    End If
                End If
            Catch ex As Exception

            End Try

            Try
                Dim val As String = txt_CessLedger.Text
                If Ary_LedgersDr.Contains(val) Then
                    ErrorProvider1.SetError(txt_CessLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else

                    If Trim(txt_CessLedger.Text) = "" Then
                    Else
                        Ary_LedgersDr.Add(txt_CessLedger.Text)
                    End If
                End If
            Catch ex As Exception

            End Try

            Try
                Dim val As String = txt_DiscountLedger.Text
                If Ary_LedgersDr.Contains(val) Then
                    ErrorProvider1.SetError(txt_DiscountLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(txt_DiscountLedger.Text) = "" Then
                    Else
                        Ary_LedgersDr.Add(txt_DiscountLedger.Text)
                    End If
                End If
            Catch ex As Exception

            End Try

            ' Txt_LedgerName1–4 belong to slots 7–10 and are checked against the six tax and
            ' discount text boxes above them.
            Try
                Dim val As String = Txt_LedgerName1.Text
                If Ary_LedgersDr.Contains(val) Then
                    ErrorProvider1.SetError(Txt_LedgerName1, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(Txt_LedgerName1.Text) = "" Then
                    Else
                        Ary_LedgersDr.Add(Txt_LedgerName1.Text)
                    End If
                End If
            Catch ex As Exception

            End Try

            Try
                Dim val As String = Txt_LedgerName2.Text
                If Ary_LedgersDr.Contains(val) Then
                    ErrorProvider1.SetError(Txt_LedgerName2, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(Txt_LedgerName2.Text) = "" Then
                    Else
                        Ary_LedgersDr.Add(Txt_LedgerName2.Text)
                    End If
                End If
            Catch ex As Exception

            End Try


            Try
                Dim val As String = Txt_LedgerName3.Text
                If Ary_LedgersDr.Contains(val) Then
                    ErrorProvider1.SetError(Txt_LedgerName3, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(Txt_LedgerName3.Text) = "" Then
                    Else
                        Ary_LedgersDr.Add(Txt_LedgerName3.Text)
                    End If
                End If
            Catch ex As Exception

            End Try

            Try
                Dim val As String = Txt_LedgerName4.Text
                If Ary_LedgersDr.Contains(val) Then
                    ErrorProvider1.SetError(Txt_LedgerName4, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(Txt_LedgerName4.Text) = "" Then
                    Else
                        Ary_LedgersDr.Add(Txt_LedgerName4.Text)
                    End If
                End If
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try


        ' A slot needs a ledger name only when its amount combo has a real column chosen,
        ' meaning something other than the placeholder text. The name must then come from the
        ' ledger combo when the slot's option box is checked, from the column header when the
        ' header option is checked, and from the text box otherwise.
        ' Slots whose amount combo is empty or on the placeholder are not checked at all.
        Try
            ' No selection is handled like the placeholder: the slot needs no ledger name and its
            ' checks are skipped.
            If cb_CrAmt_AdLeg.SelectedItem = Nothing Then
            Else
                If cb_CrAmt_AdLeg.SelectedItem.ToString = "----Select the column----" Then
                Else

                    ' The option box wins over the header box. When both are checked, only the
                    ' ledger combo is tested, matching the If/ElseIf order used when the values
                    ' are written below.
                    If chk_GSTSalesOPtion.Checked Then
                        ' The ledger combo fails when nothing is chosen and also when it rests on
                        ' the placeholder; in both cases the error is set on the ledger combo
                        ' itself.
                        If cb_GSTSales.SelectedItem = Nothing Then
                            ErrorProvider1.SetError(cb_GSTSales, "Ledgernames as per Tally should be selected")
                            Exit Sub
                        Else
                            If cb_GSTSales.SelectedItem.ToString = "----Select the column----" Then
                                ErrorProvider1.SetError(cb_GSTSales, "Ledgernames as per Tally should be selected")
                                Exit Sub

                            End If
                        End If
                    Else
                        ' With the header box checked no text is needed, because the amount
                        ' column's header becomes the name. The test compares with "" without
                        ' trimming, so a name made of spaces passes here even though the third
                        ' duplicate check treated it as blank.
                        If chk_GSTSalesasHeader.Checked = False AndAlso txt_GSTSales.Text = "" Then
                            ErrorProvider1.SetError(txt_GSTSales, "Ledgernames as per Tally should be entered")
                            Exit Sub
                        End If

                    End If

                End If
            End If

            ' Each later slot repeats slot 1's test with its own controls. Slots are checked in
            ' order 1 to 10, and the first failing one stops the click.
            If cb_IGSTAmt_AdLeg.SelectedItem = Nothing Then
            Else
                If cb_IGSTAmt_AdLeg.SelectedItem.ToString = "----Select the column----" Then
                Else

                    If chk_IGSTOPtion.Checked Then
                        If cb_IGSTLedger.SelectedItem = Nothing Then
                            ErrorProvider1.SetError(cb_IGSTLedger, "Ledgernames as per Tally should be selected")
                            Exit Sub
                        Else
                            If cb_IGSTLedger.SelectedItem.ToString = "----Select the column----" Then
                                ErrorProvider1.SetError(cb_IGSTLedger, "Ledgernames as per Tally should be selected")
                                Exit Sub

                            End If
                        End If
                    Else

                        ' Slot 2's header box is chk_IGSTAsLedger and slot 4's is
                        ' chk_SGSTAsLedger. The other tax and discount slots use boxes ending in
                        ' AsHeader or asHeader.
                        If chk_IGSTAsLedger.Checked = False AndAlso txt_IGSTLedger.Text = "" Then
                            ErrorProvider1.SetError(txt_IGSTLedger, "Ledgernames as per Tally should be entered")
                            Exit Sub
                        End If

                    End If

                End If
            End If


            If cb_CGSTAmt_AdLeg.SelectedItem = Nothing Then
            Else
                If cb_CGSTAmt_AdLeg.SelectedItem.ToString = "----Select the column----" Then
                Else

                    If chk_CGSTOption.Checked Then
                        If cb_CGSTLedger.SelectedItem = Nothing Then
                            ErrorProvider1.SetError(cb_CGSTLedger, "Ledgernames as per Tally should be selected")
                            Exit Sub
                        Else
                            If cb_CGSTLedger.SelectedItem.ToString = "----Select the column----" Then
                                ErrorProvider1.SetError(cb_CGSTLedger, "Ledgernames as per Tally should be selected")
                                Exit Sub

                            End If
                        End If
                    Else
                        If chk_CGSTasHeader.Checked = False AndAlso txt_CGSTLedger.Text = "" Then
                            ErrorProvider1.SetError(txt_CGSTLedger, "Ledgernames as per Tally should be entered")
                            Exit Sub
                        End If
                    End If

                End If
            End If

            If cb_SGSTAmt_AdLeg.SelectedItem = Nothing Then
            Else
                If cb_SGSTAmt_AdLeg.SelectedItem.ToString = "----Select the column----" Then
                Else


                    If chk_SGSTOption.Checked Then
                        If cb_SGSTLedger.SelectedItem = Nothing Then
                            ErrorProvider1.SetError(cb_SGSTLedger, "Ledgernames as per Tally should be selected")
                            Exit Sub
                        Else
                            If cb_SGSTLedger.SelectedItem.ToString = "----Select the column----" Then
                                ErrorProvider1.SetError(cb_SGSTLedger, "Ledgernames as per Tally should be selected")
                                Exit Sub

                            End If
                        End If
                    Else
                        If chk_SGSTAsLedger.Checked = False AndAlso txt_SGSTLedger.Text = "" Then
                            ErrorProvider1.SetError(txt_SGSTLedger, "Ledgernames as per Tally should be entered")
                            Exit Sub
                        End If
                    End If

                End If
            End If

            If cb_CessAmt_AdLeg.SelectedItem = Nothing Then
            Else
                If cb_CessAmt_AdLeg.SelectedItem.ToString = "----Select the column----" Then
                Else


                    ' Slot 5's option box is chk_OthersOption, paired with cb_CessLedger and
                    ' cb_CessAmt_AdLeg; its header box is chk_CessAsHeader.
                    If chk_OthersOption.Checked Then
                        If cb_CessLedger.SelectedItem = Nothing Then
                            ErrorProvider1.SetError(cb_CessLedger, "Ledgernames as per Tally should be selected")
                            Exit Sub
                        Else
                            If cb_CessLedger.SelectedItem.ToString = "----Select the column----" Then
                                ErrorProvider1.SetError(cb_CessLedger, "Ledgernames as per Tally should be selected")
                                Exit Sub

                            End If
                        End If
                    Else
                        If chk_CessAsHeader.Checked = False AndAlso txt_CessLedger.Text = "" Then
                            ErrorProvider1.SetError(txt_CessLedger, "Ledgernames as per Tally should be entered")
                            Exit Sub
                        End If
                    End If

                End If
            End If

            If cb_discountAmt_AdLeg.SelectedItem = Nothing Then
            Else
                If cb_discountAmt_AdLeg.SelectedItem.ToString = "----Select the column----" Then
                Else

                    If chk_discountOption.Checked Then
                        If cb_discountLedger.SelectedItem = Nothing Then
                            ErrorProvider1.SetError(cb_discountLedger, "Ledgernames as per Tally should be selected")
                            Exit Sub
                        Else
                            If cb_discountLedger.SelectedItem.ToString = "----Select the column----" Then
                                ErrorProvider1.SetError(cb_discountLedger, "Ledgernames as per Tally should be selected")
                                Exit Sub

                            End If
                        End If
                    Else
                        If chk_discountAsHeader.Checked = False AndAlso txt_DiscountLedger.Text = "" Then
                            ErrorProvider1.SetError(txt_DiscountLedger, "Ledgernames as per Tally should be entered")
                            Exit Sub
                        End If
                    End If

                End If
            End If

            If Cbo_LedgerNameAmt1.SelectedItem = Nothing Then
            Else
                If Cbo_LedgerNameAmt1.SelectedItem.ToString = "----Select the column----" Then
                Else


                    ' For slots 7–10 the option box is Chk_LedgerNameN and the header box is
                    ' Chk_LedgerNameAmtN, the latter named after the amount combo whose header it
                    ' selects.
                    If Chk_LedgerName1.Checked Then
                        If Cbo_LedgerName1.SelectedItem = Nothing Then
                            ErrorProvider1.SetError(Cbo_LedgerName1, "Ledgernames as per Tally should be selected")
                            Exit Sub
                        Else
                            If Cbo_LedgerName1.SelectedItem.ToString = "----Select the column----" Then
                                ErrorProvider1.SetError(Cbo_LedgerName1, "Ledgernames as per Tally should be selected")
                                Exit Sub

                            End If
                        End If
                    Else
                        ' Example: Cbo_LedgerNameAmt1 is on column "Freight", neither box is
                        ' ticked and Txt_LedgerName1 is empty, so Txt_LedgerName1 is marked.
                        ' Ticking Chk_LedgerNameAmt1 instead lets the click through, and slot 7
                        ' later takes "Freight" as its ledger name.
                        If Chk_LedgerNameAmt1.Checked = False AndAlso Txt_LedgerName1.Text = "" Then
                            ErrorProvider1.SetError(Txt_LedgerName1, "Ledgernames as per Tally should be entered")
                            Exit Sub
                        End If
                    End If

                End If
            End If

            If Cbo_LedgerNameAmt2.SelectedItem = Nothing Then
            Else
                If Cbo_LedgerNameAmt2.SelectedItem.ToString = "----Select the column----" Then
                Else


                    If Chk_LedgerName2.Checked Then
                        If Cbo_LedgerName2.SelectedItem = Nothing Then
                            ErrorProvider1.SetError(Cbo_LedgerName2, "Ledgernames as per Tally should be selected")
                            Exit Sub
                        Else
                            If Cbo_LedgerName2.SelectedItem.ToString = "----Select the column----" Then
                                ErrorProvider1.SetError(Cbo_LedgerName2, "Ledgernames as per Tally should be selected")
                                Exit Sub

                            End If
                        End If
                    Else
                        If Chk_LedgerNameAmt2.Checked = False AndAlso Txt_LedgerName2.Text = "" Then
                            ErrorProvider1.SetError(Txt_LedgerName2, "Ledgernames as per Tally should be entered")
                            Exit Sub
                        End If
                    End If

                End If
            End If

            If Cbo_LedgerNameAmt3.SelectedItem = Nothing Then
            Else
                If Cbo_LedgerNameAmt3.SelectedItem.ToString = "----Select the column----" Then
                Else


                    If Chk_LedgerName3.Checked Then
                        If Cbo_LedgerName3.SelectedItem = Nothing Then
                            ErrorProvider1.SetError(Cbo_LedgerName3, "Ledgernames as per Tally should be selected")
                            Exit Sub
                        Else
                            If Cbo_LedgerName3.SelectedItem.ToString = "----Select the column----" Then
                                ErrorProvider1.SetError(Cbo_LedgerName3, "Ledgernames as per Tally should be selected")
                                Exit Sub

                            End If
                        End If
                    Else
                        If Chk_LedgerNameAmt3.Checked = False AndAlso Txt_LedgerName3.Text = "" Then
                            ErrorProvider1.SetError(Txt_LedgerName3, "Ledgernames as per Tally should be entered")
                            Exit Sub
                        End If
                    End If

                End If
            End If

            If Cbo_LedgerNameAmt4.SelectedItem = Nothing Then
            Else
                If Cbo_LedgerNameAmt4.SelectedItem.ToString = "----Select the column----" Then
                Else

                    If Chk_LedgerName4.Checked Then
                        If Cbo_LedgerName4.SelectedItem = Nothing Then
                            ErrorProvider1.SetError(Cbo_LedgerName4, "Ledgernames as per Tally should be selected")
                            Exit Sub
                        Else
                            If Cbo_LedgerName4.SelectedItem.ToString = "----Select the column----" Then
                                ErrorProvider1.SetError(Cbo_LedgerName4, "Ledgernames as per Tally should be selected")
                                Exit Sub

                            End If
                        End If
                    Else
                        If Chk_LedgerNameAmt4.Checked = False AndAlso Txt_LedgerName4.Text = "" Then
                            ErrorProvider1.SetError(Txt_LedgerName4, "Ledgernames as per Tally should be entered")
                            Exit Sub
                        End If
                    End If

                End If
            End If


        Catch ex As Exception

        End Try

        ' Every check has passed at this point, and each slot is now written in its own Try. A
        ' slot whose amount combo has no selection throws at its first ToString. The Catch then
        ' skips the slot, so its variables keep whatever an earlier click left in them and it adds
        ' nothing to the lists.
        Try

            ' Both lists are cleared before slot 1's first ToString, so they are emptied even when
            ' slot 1 is skipped. They are filled together: each slot with a combo-based name adds
            ' its ledger combo value to SerJv_dr1 and its amount column to SerJv_Dr2. The same
            ' index in both lists therefore refers to the same slot.
            SerJv_dr1.Clear()
            SerJv_Dr2.Clear()
            ' A slot whose amount combo rests on the placeholder is not skipped here. The
            ' placeholder text becomes its amount column, and its name type is still chosen from
            ' the check boxes.
            LedgerAmount1 = cb_CrAmt_AdLeg.SelectedItem.ToString

            ' If neither radio button is checked, ledgerAmountType1 keeps its value from before.
            If RB_Ledger1_Cr.Checked = True Then
                ledgerAmountType1 = "cr"
            ElseIf RB_Ledger1_Dr.Checked = True Then
                ledgerAmountType1 = "dr"
            End If
            ' Three name types are recorded. "columnwithledgernames" takes the ledger combo,
            ' "headerasledgername" takes the amount column's header and "textboxvalue" takes the
            ' typed text; only the first two add to the paired lists. Example: chk_GSTSalesOPtion
            ' checked, amount column "Sales Amt", ledger combo "Party Ledger". Slot 1 gets
            ' ledgerName1 = ColLedger1 = "Party Ledger" and HeadrLedger1 = "Sales Amt", and both
            ' lists gain one entry at index 0.
            If chk_GSTSalesOPtion.Checked = True Then
                ledgerName1 = cb_GSTSales.SelectedItem.ToString
                LedgerNameType1 = "columnwithledgernames"
                ColLedger1 = cb_GSTSales.SelectedItem.ToString
                HeadrLedger1 = cb_CrAmt_AdLeg.SelectedItem.ToString
                SerJv_dr1.Add(ColLedger1)
                SerJv_Dr2.Add(HeadrLedger1)
            ElseIf chk_GSTSalesasHeader.Checked = True Then
                ledgerName1 = cb_CrAmt_AdLeg.SelectedItem.ToString
                LedgerNameType1 = "headerasledgername"
                ' Convert.ToString gives "" when the ledger combo has no selection. The header
                ' case therefore still adds an entry to both lists and keeps them the same length.
                ColLedger1 = Convert.ToString(cb_GSTSales.SelectedItem)
                HeadrLedger1 = cb_CrAmt_AdLeg.SelectedItem.ToString
                SerJv_dr1.Add(ColLedger1)
                SerJv_Dr2.Add(HeadrLedger1)
            Else
                ' In the text box case ColLedger1 and HeadrLedger1 are left as they were and
                ' nothing is added to the lists, so later slots take the next free list index.
                ledgerName1 = txt_GSTSales.Text
                LedgerNameType1 = "textboxvalue"
            End If
        Catch ex As Exception

        End Try

        Try
            LedgerAmount2 = cb_IGSTAmt_AdLeg.SelectedItem.ToString

            If RB_Ledger2_Cr.Checked = True Then
                ledgerAmountType2 = "cr"
            ElseIf RB_Ledger2_Dr.Checked = True Then
                ledgerAmountType2 = "dr"
            End If
            ' Example: slot 1 used its text box and slot 2 uses its ledger combo. ColLedger2 and
            ' HeadrLedger2 then land at index 0 of the lists, not index 1.
            If chk_IGSTOPtion.Checked = True Then
                ledgerName2 = cb_IGSTLedger.SelectedItem.ToString
                LedgerNameType2 = "columnwithledgernames"
                ColLedger2 = cb_IGSTLedger.SelectedItem.ToString
                HeadrLedger2 = cb_IGSTAmt_AdLeg.SelectedItem.ToString
                SerJv_dr1.Add(ColLedger2)
                SerJv_Dr2.Add(HeadrLedger2)
            ElseIf chk_IGSTAsLedger.Checked = True Then
                ledgerName2 = cb_IGSTAmt_AdLeg.SelectedItem.ToString
                LedgerNameType2 = "headerasledgername"
                ColLedger2 = Convert.ToString(cb_IGSTLedger.SelectedItem)
                HeadrLedger2 = cb_IGSTAmt_AdLeg.SelectedItem.ToString
                SerJv_dr1.Add(ColLedger2)
                SerJv_Dr2.Add(HeadrLedger2)
            Else
                ledgerName2 = txt_IGSTLedger.Text
                LedgerNameType2 = "textboxvalue"
            End If
        Catch ex As Exception

        End Try

        Try
            ' Slots 3 to 6 follow the same pattern with their own cb_/chk_/txt_ controls and
            ' RB_Ledger3–6 radio pairs, each adding to the lists only in the two combo-based
            ' modes.
            LedgerAmount3 = cb_CGSTAmt_AdLeg.SelectedItem.ToString

            If RB_Ledger3_Cr.Checked = True Then
                ledgerAmountType3 = "cr"
            ElseIf RB_Ledger3_Dr.Checked = True Then
                ledgerAmountType3 = "dr"
            End If
            If chk_CGSTOption.Checked = True Then
                ledgerName3 = cb_CGSTLedger.SelectedItem.ToString
                LedgerNameType3 = "columnwithledgernames"
                ColLedger3 = cb_CGSTLedger.SelectedItem.ToString
                HeadrLedger3 = cb_CGSTAmt_AdLeg.SelectedItem.ToString
                SerJv_dr1.Add(ColLedger3)
                SerJv_Dr2.Add(HeadrLedger3)
            ElseIf chk_CGSTasHeader.Checked = True Then
                ledgerName3 = cb_CGSTAmt_AdLeg.SelectedItem.ToString
                LedgerNameType3 = "headerasledgername"
                ColLedger3 = Convert.ToString(cb_CGSTLedger.SelectedItem)
                HeadrLedger3 = cb_CGSTAmt_AdLeg.SelectedItem.ToString
                SerJv_dr1.Add(ColLedger3)
                SerJv_Dr2.Add(HeadrLedger3)
            Else
                ledgerName3 = txt_CGSTLedger.Text
                LedgerNameType3 = "textboxvalue"
            End If
        Catch ex As Exception

        End Try

        Try
            LedgerAmount4 = cb_SGSTAmt_AdLeg.SelectedItem.ToString

            If RB_Ledger4_Cr.Checked = True Then
                ledgerAmountType4 = "cr"
            ElseIf RB_Ledger4_Dr.Checked = True Then
                ledgerAmountType4 = "dr"
            End If
            If chk_SGSTOption.Checked = True Then
                ledgerName4 = cb_SGSTLedger.SelectedItem.ToString
                LedgerNameType4 = "columnwithledgernames"
                ColLedger4 = cb_SGSTLedger.SelectedItem.ToString
                HeadrLedger4 = cb_SGSTAmt_AdLeg.SelectedItem.ToString
                SerJv_dr1.Add(ColLedger4)
                SerJv_Dr2.Add(HeadrLedger4)
            ElseIf chk_SGSTAsLedger.Checked = True Then
                ledgerName4 = cb_SGSTAmt_AdLeg.SelectedItem.ToString
                LedgerNameType4 = "headerasledgername"
                ColLedger4 = Convert.ToString(cb_SGSTLedger.SelectedItem)
                HeadrLedger4 = cb_SGSTAmt_AdLeg.SelectedItem.ToString
                SerJv_dr1.Add(ColLedger4)
                SerJv_Dr2.Add(HeadrLedger4)
            Else
                ledgerName4 = txt_SGSTLedger.Text
                LedgerNameType4 = "textboxvalue"
            End If
        Catch ex As Exception

        End Try

        Try
            LedgerAmount5 = cb_CessAmt_AdLeg.SelectedItem.ToString

            If RB_Ledger5_Cr.Checked = True Then
                ledgerAmountType5 = "cr"
            ElseIf RB_Ledger5_Dr.Checked = True Then
                ledgerAmountType5 = "dr"
            End If
            ' chk_OthersOption is checked first, so when it and chk_CessAsHeader are both ticked
            ' slot 5 takes its name from cb_CessLedger.
            If chk_OthersOption.Checked = True Then
                ledgerName5 = cb_CessLedger.SelectedItem.ToString
                LedgerNameType5 = "columnwithledgernames"
                ColLedger5 = cb_CessLedger.SelectedItem.ToString
                HeadrLedger5 = cb_CessAmt_AdLeg.SelectedItem.ToString
                SerJv_dr1.Add(ColLedger5)
                SerJv_Dr2.Add(HeadrLedger5)
            ElseIf chk_CessAsHeader.Checked = True Then
                ledgerName5 = cb_CessAmt_AdLeg.SelectedItem.ToString
                LedgerNameType5 = "headerasledgername"
                ColLedger5 = Convert.ToString(cb_CessLedger.SelectedItem)
                HeadrLedger5 = cb_CessAmt_AdLeg.SelectedItem.ToString
                SerJv_dr1.Add(ColLedger5)
                SerJv_Dr2.Add(HeadrLedger5)
            Else
                ledgerName5 = txt_CessLedger.Text
                LedgerNameType5 = "textboxvalue"
            End If
        Catch ex As Exception

        End Try


        Try
            ' A slot that throws partway through, after some of its variables are set, keeps the
            ' new values up to that point and the old ones after it.
            LedgerAmount6 = cb_discountAmt_AdLeg.SelectedItem.ToString

            If RB_Ledger6_Cr.Checked = True Then
                ledgerAmountType6 = "cr"
            ElseIf RB_Ledger6_Dr.Checked = True Then
                ledgerAmountType6 = "dr"
            End If
            If chk_discountOption.Checked = True Then
                ledgerName6 = cb_discountLedger.SelectedItem.ToString
                LedgerNameType6 = "columnwithledgernames"
                ColLedger6 = cb_discountLedger.SelectedItem.ToString
                HeadrLedger6 = cb_discountAmt_AdLeg.SelectedItem.ToString
                SerJv_dr1.Add(ColLedger6)
                SerJv_Dr2.Add(HeadrLedger6)
            ElseIf chk_discountAsHeader.Checked = True Then
                ledgerName6 = cb_discountAmt_AdLeg.SelectedItem.ToString
                LedgerNameType6 = "headerasledgername"
                ColLedger6 = Convert.ToString(cb_discountLedger.SelectedItem)
                HeadrLedger6 = cb_discountAmt_AdLeg.SelectedItem.ToString
                SerJv_dr1.Add(ColLedger6)
                SerJv_Dr2.Add(HeadrLedger6)
            Else
                ledgerName6 = txt_DiscountLedger.Text
                LedgerNameType6 = "textboxvalue"
            End If
        Catch ex As Exception

        End Try

        ' Slot 7 is the first extra ledger: its variables are numbered 7 while its controls are
        ' numbered 1.
        Try
            LedgerAmount7 = Cbo_LedgerNameAmt1.SelectedItem.ToString

            If RB_Ledger7_Cr.Checked = True Then
                ledgerAmountType7 = "cr"
            ElseIf RB_Ledger7_Dr.Checked = True Then
                ledgerAmountType7 = "dr"
            End If
            If Chk_LedgerName1.Checked = True Then
                ledgerName7 = Cbo_LedgerName1.SelectedItem.ToString
                LedgerNameType7 = "columnwithledgernames"
                ColLedger7 = Cbo_LedgerName1.SelectedItem.ToString
                HeadrLedger7 = Cbo_LedgerNameAmt1.SelectedItem.ToString
                SerJv_dr1.Add(ColLedger7)
                SerJv_Dr2.Add(HeadrLedger7)
            ElseIf Chk_LedgerNameAmt1.Checked = True Then
                ledgerName7 = Cbo_LedgerNameAmt1.SelectedItem.ToString
                LedgerNameType7 = "headerasledgername"
                ColLedger7 = Convert.ToString(Cbo_LedgerName1.SelectedItem)
                HeadrLedger7 = Cbo_LedgerNameAmt1.SelectedItem.ToString
                SerJv_dr1.Add(ColLedger7)
                SerJv_Dr2.Add(HeadrLedger7)
            Else
                ledgerName7 = Txt_LedgerName1.Text
                LedgerNameType7 = "textboxvalue"
            End If
        Catch ex As Exception

        End Try


        ' Slots 8 to 10 follow slot 7 with Cbo_LedgerName2–4, Cbo_LedgerNameAmt2–4,
        ' Chk_LedgerName2–4, Chk_LedgerNameAmt2–4 and the RB_Ledger8–10 radio pairs.
        Try
            LedgerAmount8 = Cbo_LedgerNameAmt2.SelectedItem.ToString

            If RB_Ledger8_Cr.Checked = True Then
                ledgerAmountType8 = "cr"
            ElseIf RB_Ledger8_Dr.Checked = True Then
                ledgerAmountType8 = "dr"
            End If
            If Chk_LedgerName2.Checked = True Then
                ledgerName8 = Cbo_LedgerName2.SelectedItem.ToString
                LedgerNameType8 = "columnwithledgernames"
                ColLedger8 = Cbo_LedgerName2.SelectedItem.ToString
                HeadrLedger8 = Cbo_LedgerNameAmt2.SelectedItem.ToString
                SerJv_dr1.Add(ColLedger8)
                SerJv_Dr2.Add(HeadrLedger8)
            ElseIf Chk_LedgerNameAmt2.Checked = True Then
                ledgerName8 = Cbo_LedgerNameAmt2.SelectedItem.ToString
                LedgerNameType8 = "headerasledgername"
                ColLedger8 = Convert.ToString(Cbo_LedgerName2.SelectedItem)
                HeadrLedger8 = Cbo_LedgerNameAmt2.SelectedItem.ToString
                SerJv_dr1.Add(ColLedger8)
                SerJv_Dr2.Add(HeadrLedger8)
            Else
                ledgerName8 = Txt_LedgerName2.Text
                LedgerNameType8 = "textboxvalue"
            End If
        Catch ex As Exception

        End Try

        Try
            LedgerAmount9 = Cbo_LedgerNameAmt3.SelectedItem.ToString

            If RB_Ledger9_Cr.Checked = True Then
                ledgerAmountType9 = "cr"
            ElseIf RB_Ledger9_Dr.Checked = True Then
                ledgerAmountType9 = "dr"
            End If
            If Chk_LedgerName3.Checked = True Then
                ledgerName9 = Cbo_LedgerName3.SelectedItem.ToString
                LedgerNameType9 = "columnwithledgernames"
                ColLedger9 = Cbo_LedgerName3.SelectedItem.ToString
                HeadrLedger9 = Cbo_LedgerNameAmt3.SelectedItem.ToString
                SerJv_dr1.Add(ColLedger9)
                SerJv_Dr2.Add(HeadrLedger9)
            ElseIf Chk_LedgerNameAmt3.Checked = True Then
                ledgerName9 = Cbo_LedgerNameAmt3.SelectedItem.ToString
                LedgerNameType9 = "headerasledgername"
                ColLedger9 = Convert.ToString(Cbo_LedgerName3.SelectedItem)
                HeadrLedger9 = Cbo_LedgerNameAmt3.SelectedItem.ToString
                SerJv_dr1.Add(ColLedger9)
                SerJv_Dr2.Add(HeadrLedger9)
            Else
                ledgerName9 = Txt_LedgerName3.Text
                LedgerNameType9 = "textboxvalue"
            End If
        Catch ex As Exception

        End Try

        Try
            LedgerAmount10 = Cbo_LedgerNameAmt4.SelectedItem.ToString

            If RB_Ledger10_Cr.Checked = True Then
                ledgerAmountType10 = "cr"
            ElseIf RB_Ledger10_Dr.Checked = True Then
                ledgerAmountType10 = "dr"
            End If
            If Chk_LedgerName4.Checked = True Then
                ledgerName10 = Cbo_LedgerName4.SelectedItem.ToString
                LedgerNameType10 = "columnwithledgernames"
                ColLedger10 = Cbo_LedgerName4.SelectedItem.ToString
                HeadrLedger10 = Cbo_LedgerNameAmt4.SelectedItem.ToString
                SerJv_dr1.Add(ColLedger10)
                SerJv_Dr2.Add(HeadrLedger10)
            ElseIf Chk_LedgerNameAmt4.Checked = True Then
                ledgerName10 = Cbo_LedgerNameAmt4.SelectedItem.ToString
                LedgerNameType10 = "headerasledgername"
                ColLedger10 = Convert.ToString(Cbo_LedgerName4.SelectedItem)
                HeadrLedger10 = Cbo_LedgerNameAmt4.SelectedItem.ToString
                SerJv_dr1.Add(ColLedger10)
                SerJv_Dr2.Add(HeadrLedger10)
            Else
                ledgerName10 = Txt_LedgerName4.Text
                LedgerNameType10 = "textboxvalue"
            End If
        Catch ex As Exception

        End Try

        ' Close is reached only when no check returned early. The method keeps running after Close
        ' returns, so the next line still executes.
        Me.Close()

        ' btnAddDr becomes True only on this path, after every slot has been written. A click
        ' stopped by a check leaves it unchanged.
        btnAddDr = True


    End Sub


End Class
