' Checks the ten ledger slots of the additional-ledgers dialog and, only if every check passes,
' copies each slot's amount column, credit or debit side, ledger name and name type into
' GlobalVariable1, then closes the form. Btn_OK_Click runs four checks in a fixed order: duplicate
' amount columns, duplicate ledger-name columns, duplicate typed ledger names, and a per-slot
' check that a ticked column option has a column selected. The first failing check marks its
' control through ErrorProvider1 and returns, so the form stays open and GlobalVariable1 is not
' written. Each slot is then stored in its own Try block, so a slot that throws is skipped while
' the others are still written.
Partial Public Class Frm_AdditionalLedgers
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every Exit Sub in this handler comes before the first assignment to GlobalVariable1, so a
    ''' rejected click never leaves half-stored settings. Exceptions are swallowed by empty Catch
    ''' clauses throughout, so the click never reports an error; a throw just ends the block it
    ''' happens in.
    ''' </summary>
    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        ' Cleared first so that a mark from an earlier click goes away once the user has fixed
        ' that control. Each check returns on its first hit, so at most one new mark is shown per
        ' click.
        ErrorProvider1.Clear()

        Try
            ' Holds the amount columns seen so far, in slot order 1 to 10. Each combo is compared
            ' only with earlier slots, so when two combos match, the mark goes on the later one.
            Dim LedgerAmount_arl As New ArrayList

            ' Each combo has its own Try, so an unset combo does not stop the checks on the combos
            ' after it.
            Try
                ' SelectedItem is Nothing when no column is picked, and ToString then throws. The
                ' empty Catch skips the slot, so an unset amount combo takes part in no comparison
                ' and is not added.
                Dim sdsdfsddsdf = cb_CrAmt_AdLeg.SelectedItem.ToString()
                ' The placeholder is exempt, so any number of slots left on "----Select the
                ' column----" never clash. Example: slot 1 on "Amount A" gives the list ["Amount
                ' A"]; slot 2 also on "Amount A" finds it, marks cb_IGSTAmt_AdLeg and returns. The
                ' comparison is ArrayList.Contains with string equality, so it is case-sensitive
                ' and "amount a" would pass.
                If sdsdfsddsdf <> "----Select the column----" AndAlso LedgerAmount_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(cb_CrAmt_AdLeg, "Selected specific amount column for ledgernames already exist")
                    ' Returning here leaves the form open with the error icon on this combo.
                    Exit Sub
                Else
                    ' The placeholder is added as well. Later placeholder choices are still exempt
                    ' from the test, so this entry never causes a clash.
                    LedgerAmount_arl.Add(cb_CrAmt_AdLeg.SelectedItem.ToString())
                End If
            Catch ex As Exception
            End Try
            Try
                ' Slot 2's amount column is compared against slot 1's.
                Dim sdsdfsddsdf = cb_IGSTAmt_AdLeg.SelectedItem.ToString()
                If sdsdfsddsdf <> "----Select the column----" AndAlso LedgerAmount_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(cb_IGSTAmt_AdLeg, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    LedgerAmount_arl.Add(cb_IGSTAmt_AdLeg.SelectedItem.ToString())
                End If
            Catch ex As Exception
            End Try
            Try
                ' Slot 3 is compared against slots 1 and 2, and so on, with the list growing by
                ' one entry for each set combo.
                Dim sdsdfsddsdf = cb_CGSTAmt_AdLeg.SelectedItem.ToString()
                If sdsdfsddsdf <> "----Select the column----" AndAlso LedgerAmount_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(cb_CGSTAmt_AdLeg, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    LedgerAmount_arl.Add(cb_CGSTAmt_AdLeg.SelectedItem.ToString())
                End If
            Catch ex As Exception
            End Try
            Try
                Dim sdsdfsddsdf = cb_SGSTAmt_AdLeg.SelectedItem.ToString()
                If sdsdfsddsdf <> "----Select the column----" AndAlso LedgerAmount_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(cb_SGSTAmt_AdLeg, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    LedgerAmount_arl.Add(cb_SGSTAmt_AdLeg.SelectedItem.ToString())
                End If
            Catch ex As Exception
            End Try
            Try
                ' Slot 5's amount combo is the cess one. It shares the same list, so no column may
                ' serve as the amount of two slots.
                Dim sdsdfsddsdf = cb_CessAmt_AdLeg.SelectedItem.ToString()
                If sdsdfsddsdf <> "----Select the column----" AndAlso LedgerAmount_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(cb_CessAmt_AdLeg, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    LedgerAmount_arl.Add(cb_CessAmt_AdLeg.SelectedItem.ToString())
                End If
            Catch ex As Exception
            End Try
            Try
                Dim sdsdfsddsdf = cb_discountAmt_AdLeg.SelectedItem.ToString()
                If sdsdfsddsdf <> "----Select the column----" AndAlso LedgerAmount_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(cb_discountAmt_AdLeg, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    LedgerAmount_arl.Add(cb_discountAmt_AdLeg.SelectedItem.ToString())
                End If
            Catch ex As Exception
            End Try
            Try
                ' Slots 7 to 10 use the Cbo_LedgerNameAmt combos and join the same list, so the
                ' uniqueness rule covers all ten amount combos together.
                Dim sdsdfsddsdf = Cbo_LedgerNameAmt1.SelectedItem.ToString()
                If sdsdfsddsdf <> "----Select the column----" AndAlso LedgerAmount_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(Cbo_LedgerNameAmt1, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    LedgerAmount_arl.Add(Cbo_LedgerNameAmt1.SelectedItem.ToString())
                End If
            Catch ex As Exception
            End Try

            Try
                Dim sdsdfsddsdf = Cbo_LedgerNameAmt2.SelectedItem.ToString()
                If sdsdfsddsdf <> "----Select the column----" AndAlso LedgerAmount_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(Cbo_LedgerNameAmt2, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    LedgerAmount_arl.Add(Cbo_LedgerNameAmt2.SelectedItem.ToString())
                End If
            Catch ex As Exception
            End Try
            Try
                Dim sdsdfsddsdf = Cbo_LedgerNameAmt3.SelectedItem.ToString()
                If sdsdfsddsdf <> "----Select the column----" AndAlso LedgerAmount_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(Cbo_LedgerNameAmt3, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    LedgerAmount_arl.Add(Cbo_LedgerNameAmt3.SelectedItem.ToString())
                End If
            Catch ex As Exception
            End Try
            Try
                Dim sdsdfsddsdf = Cbo_LedgerNameAmt4.SelectedItem.ToString()
                If sdsdfsddsdf <> "----Select the column----" AndAlso LedgerAmount_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(Cbo_LedgerNameAmt4, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    LedgerAmount_arl.Add(Cbo_LedgerNameAmt4.SelectedItem.ToString())
                End If
            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try

        Try
            ' A separate list for ledger-name columns. Because the lists are separate, one column
            ' may be a slot's amount and another slot's ledger-name column without error, since
            ' only values within the same list are compared.
            Dim LedgerNames_arl As New ArrayList
            Try
                ' With an item selected, the chosen column is compared, and the placeholder is
                ' again exempt. With nothing selected, ToString throws and the Catch branch
                ' compares the typed Text instead.
                Dim sdsdfsddsdf = cb_GSTSales.SelectedItem.ToString()
                If sdsdfsddsdf <> "----Select the column----" AndAlso LedgerNames_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(cb_GSTSales, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    LedgerNames_arl.Add(cb_GSTSales.SelectedItem.ToString())
                End If
            Catch ex As Exception
                ' Reached when SelectedItem is Nothing, so the user may have typed a name into the
                ' combo. Here the placeholder gets no exemption, and typed text shares the list
                ' with selected items from other slots. A typed "Sales" therefore clashes with
                ' "Sales" selected in an earlier slot.
                Dim sdsdfsddsdf = cb_GSTSales.Text
                If LedgerNames_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(cb_GSTSales, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    ' Trim makes space-only text count as empty, so "   " is not added. Because
                    ' blanks never enter the list, two empty combos never clash with each other.
                    If Trim(cb_GSTSales.Text) = "" Then
                    Else
                        LedgerNames_arl.Add(cb_GSTSales.Text)
                    End If
                End If
            End Try
            Try
                ' Slot 2's ledger-name combo follows the same select-or-typed rule against slot
                ' 1's entry.
                Dim sdsdfsddsdf = cb_IGSTLedger.SelectedItem.ToString()
                If sdsdfsddsdf <> "----Select the column----" AndAlso LedgerNames_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(cb_IGSTLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    LedgerNames_arl.Add(cb_IGSTLedger.SelectedItem.ToString())
                End If
            Catch ex As Exception
                Dim sdsdfsddsdf = cb_IGSTLedger.Text
                If LedgerNames_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(cb_IGSTLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(cb_IGSTLedger.Text) = "" Then
                    Else
                        LedgerNames_arl.Add(cb_IGSTLedger.Text)
                    End If
                End If
            End Try
            Try
                Dim sdsdfsddsdf = cb_CGSTLedger.SelectedItem.ToString()
                If sdsdfsddsdf <> "----Select the column----" AndAlso LedgerNames_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(cb_CGSTLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    LedgerNames_arl.Add(cb_CGSTLedger.SelectedItem.ToString())
                End If
            Catch ex As Exception
                Dim sdsdfsddsdf = cb_CGSTLedger.Text
                If LedgerNames_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(cb_CGSTLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(cb_CGSTLedger.Text) = "" Then
                    Else
                        LedgerNames_arl.Add(cb_CGSTLedger.Text)
                    End If
                End If
            End Try
            Try
                Dim sdsdfsddsdf = cb_SGSTLedger.SelectedItem.ToString()
                If sdsdfsddsdf <> "----Select the column----" AndAlso LedgerNames_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(cb_SGSTLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    LedgerNames_arl.Add(cb_SGSTLedger.SelectedItem.ToString())
                End If
            Catch ex As Exception
                Dim sdsdfsddsdf = cb_SGSTLedger.Text
                If LedgerNames_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(cb_SGSTLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(cb_SGSTLedger.Text) = "" Then
                    Else
                        LedgerNames_arl.Add(cb_SGSTLedger.Text)
                    End If
                End If
            End Try
            Try
                ' Slot 5 uses the cess ledger combo. It is paired with chk_OthersOption in the
                ' checks and stores below.
                Dim sdsdfsddsdf = cb_CessLedger.SelectedItem.ToString()
                If sdsdfsddsdf <> "----Select the column----" AndAlso LedgerNames_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(cb_CessLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    LedgerNames_arl.Add(cb_CessLedger.SelectedItem.ToString())
                End If
            Catch ex As Exception
                Dim sdsdfsddsdf = cb_CessLedger.Text
                If LedgerNames_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(cb_CessLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(cb_CessLedger.Text) = "" Then
                    Else
                        LedgerNames_arl.Add(cb_CessLedger.Text)
                    End If
                End If
            End Try
            Try
                ' Slot 6's discount ledger combo. The Contains test uses the untrimmed text, so "
                ' Sales" and "Sales" count as different.
                Dim sdsdfsddsdf = cb_discountLedger.SelectedItem.ToString()
                If sdsdfsddsdf <> "----Select the column----" AndAlso LedgerNames_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(cb_discountLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    LedgerNames_arl.Add(cb_discountLedger.SelectedItem.ToString())
                End If
            Catch ex As Exception
                Dim sdsdfsddsdf = cb_discountLedger.Text
                If LedgerNames_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(cb_discountLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(cb_discountLedger.Text) = "" Then
                    Else
                        LedgerNames_arl.Add(cb_discountLedger.Text)
                    End If
                End If
            End Try

            Try
                ' Slots 7 to 10 use Cbo_LedgerName1 to Cbo_LedgerName4 and keep appending to the
                ' same list, so a name may appear in only one of the ten slots.
                Dim sdsdfsddsdf = Cbo_LedgerName1.SelectedItem.ToString()
                If sdsdfsddsdf <> "----Select the column----" AndAlso LedgerNames_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(Cbo_LedgerName1, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    LedgerNames_arl.Add(Cbo_LedgerName1.SelectedItem.ToString())
                End If
            Catch ex As Exception
                Dim sdsdfsddsdf = Cbo_LedgerName1.Text
                If LedgerNames_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(Cbo_LedgerName1, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(Cbo_LedgerName1.Text) = "" Then
                    Else
                        LedgerNames_arl.Add(Cbo_LedgerName1.Text)
                    End If
                End If
            End Try

            Try
                Dim sdsdfsddsdf = Cbo_LedgerName2.SelectedItem.ToString()
                If sdsdfsddsdf <> "----Select the column----" AndAlso LedgerNames_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(Cbo_LedgerName2, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    LedgerNames_arl.Add(Cbo_LedgerName2.SelectedItem.ToString())
                End If
            Catch ex As Exception
                Dim sdsdfsddsdf = Cbo_LedgerName2.Text
                If LedgerNames_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(Cbo_LedgerName2, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(Cbo_LedgerName2.Text) = "" Then
                    Else
                        LedgerNames_arl.Add(Cbo_LedgerName2.Text)
                    End If
                End If
            End Try
            Try
                Dim sdsdfsddsdf = Cbo_LedgerName3.SelectedItem.ToString()
                If sdsdfsddsdf <> "----Select the column----" AndAlso LedgerNames_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(Cbo_LedgerName3, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    LedgerNames_arl.Add(Cbo_LedgerName3.SelectedItem.ToString())
                End If
            Catch ex As Exception
                Dim sdsdfsddsdf = Cbo_LedgerName3.Text
                If LedgerNames_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(Cbo_LedgerName3, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(Cbo_LedgerName3.Text) = "" Then
                    Else
                        LedgerNames_arl.Add(Cbo_LedgerName3.Text)
                    End If
                End If
            End Try
            Try
                ' Slot 10 is the last entry, so whatever it adds is compared against nothing after
                ' it.
                Dim sdsdfsddsdf = Cbo_LedgerName4.SelectedItem.ToString()
                If sdsdfsddsdf <> "----Select the column----" AndAlso LedgerNames_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(Cbo_LedgerName4, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    LedgerNames_arl.Add(Cbo_LedgerName4.SelectedItem.ToString())
                End If
            Catch ex As Exception
                Dim sdsdfsddsdf = Cbo_LedgerName4.Text
                If LedgerNames_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(Cbo_LedgerName4, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    LedgerNames_arl.Add(Cbo_LedgerName4.Text)
                End If
            End Try

        Catch ex As Exception
        End Try


        Try
            ' A third list for the names typed into the text boxes. These are the values stored as
            ' ledger names when ConnectTally_Status is not "Yes".
            Dim SingleLedger_arl As New ArrayList

            Try
                ' Reading Text does not throw, so this Try and its empty Catch only guard against
                ' unexpected failures.
                Dim sdsdfsddsdf = txt_GSTSales.Text
                ' Contains runs before the blank test, but blanks are never added, so an empty box
                ' never matches. Example: Txt_LedgerName1 "Freight" and Txt_LedgerName3 "Freight"
                ' put the mark on Txt_LedgerName3 and stop the click; "freight" would pass,
                ' because the test is case-sensitive.
                If SingleLedger_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(txt_GSTSales, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(txt_GSTSales.Text) = "" Then
                    Else
                        SingleLedger_arl.Add(txt_GSTSales.Text)
                    End If

                End If
            Catch ex As Exception
            End Try
            Try
                ' The same rule applies for slot 2's text box against slot 1's.
                Dim sdsdfsddsdf = txt_IGSTLedger.Text
                If SingleLedger_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(txt_IGSTLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(txt_IGSTLedger.Text) = "" Then
                    Else
                        SingleLedger_arl.Add(txt_IGSTLedger.Text)
                    End If
                End If
            Catch ex As Exception
            End Try
            Try
                Dim sdsdfsddsdf = txt_CGSTLedger.Text
                If SingleLedger_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(txt_CGSTLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(txt_CGSTLedger.Text) = "" Then
                    Else
                        SingleLedger_arl.Add(txt_CGSTLedger.Text)
                    End If
                End If
            Catch ex As Exception
            End Try
            Try
                Dim sdsdfsddsdf = txt_SGSTLedger.Text
                If SingleLedger_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(txt_SGSTLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(txt_SGSTLedger.Text) = "" Then
                    Else
                        SingleLedger_arl.Add(txt_SGSTLedger.Text)
                    End If
                End If
            Catch ex As Exception
            End Try
            Try
                Dim sdsdfsddsdf = txt_CessLedger.Text
                If SingleLedger_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(txt_CessLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(txt_CessLedger.Text) = "" Then
                    Else
                        SingleLedger_arl.Add(txt_CessLedger.Text)
                    End If
                End If
            Catch ex As Exception
            End Try
            Try
                ' Slot 6's discount text box is compared against the five before it.
                Dim sdsdfsddsdf = txt_DiscountLedger.Text
                If SingleLedger_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(txt_DiscountLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(txt_DiscountLedger.Text) = "" Then
                    Else
                        SingleLedger_arl.Add(txt_DiscountLedger.Text)
                    End If
                End If
            Catch ex As Exception
            End Try
            Try
                ' The Txt_LedgerName boxes carry slots 7 to 10 into the same list.
                Dim sdsdfsddsdf = Txt_LedgerName1.Text
                If SingleLedger_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(Txt_LedgerName1, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(Txt_LedgerName1.Text) = "" Then
                    Else
                        SingleLedger_arl.Add(Txt_LedgerName1.Text)
                    End If
                End If
            Catch ex As Exception
            End Try
            Try
                Dim sdsdfsddsdf = Txt_LedgerName2.Text
                If SingleLedger_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(Txt_LedgerName2, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(Txt_LedgerName2.Text) = "" Then
                    Else
                        SingleLedger_arl.Add(Txt_LedgerName2.Text)
                    End If
                End If
            Catch ex As Exception
            End Try
            Try
                Dim sdsdfsddsdf = Txt_LedgerName3.Text
                If SingleLedger_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(Txt_LedgerName3, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(Txt_LedgerName3.Text) = "" Then
                    Else
                        SingleLedger_arl.Add(Txt_LedgerName3.Text)
                    End If
                End If
            Catch ex As Exception
            End Try
            Try
                ' The last text box. If it passes, all three duplicate checks are done.
                Dim sdsdfsddsdf = Txt_LedgerName4.Text
                If SingleLedger_arl.Contains(sdsdfsddsdf) Then
                    ErrorProvider1.SetError(Txt_LedgerName4, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(Txt_LedgerName4.Text) = "" Then
                    Else
                        SingleLedger_arl.Add(Txt_LedgerName4.Text)
                    End If
                End If
            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try


        ' This Try also holds slot 1's stores. The loop runs before slot 1's amount is read,
        ' because a missing slot 1 amount throws and would otherwise skip the check for all ten
        ' slots.
        Try
            ' A ticked ledger-name column option, in this slot or a later one, needs a selected
            ' column before anything is stored.
            Dim options As CheckBox() = {chk_GSTSalesOPtion, chk_IGSTOPtion, chk_CGSTOption, chk_SGSTOption, chk_OthersOption, chk_discountOption, Chk_LedgerName1, Chk_LedgerName2, Chk_LedgerName3, Chk_LedgerName4}
            ' The three arrays are parallel: index i is slot i + 1, and it matches the order of
            ' the store blocks below. A reorder in one array must be made in all three.
            Dim amounts As ComboBox() = {cb_CrAmt_AdLeg, cb_IGSTAmt_AdLeg, cb_CGSTAmt_AdLeg, cb_SGSTAmt_AdLeg, cb_CessAmt_AdLeg, cb_discountAmt_AdLeg, Cbo_LedgerNameAmt1, Cbo_LedgerNameAmt2, Cbo_LedgerNameAmt3, Cbo_LedgerNameAmt4}
            ' The column combos are checked through SelectedItem only, so text typed into one does
            ' not count as a selected column here.
            Dim columns As ComboBox() = {cb_GSTSales, cb_IGSTLedger, cb_CGSTLedger, cb_SGSTLedger, cb_CessLedger, cb_discountLedger, Cbo_LedgerName1, Cbo_LedgerName2, Cbo_LedgerName3, Cbo_LedgerName4}
            For i As Integer = 0 To options.Length - 1
                ' A slot whose amount combo is unset is not checked, since reading its amount
                ' throws and skips its store block anyway. Example: with Chk_LedgerName2 ticked,
                ' Cbo_LedgerNameAmt2 set and Cbo_LedgerName2 unset, i = 7 marks Cbo_LedgerName2
                ' and nothing is stored.
                If options(i).Checked = True AndAlso amounts(i).SelectedItem IsNot Nothing AndAlso columns(i).SelectedItem Is Nothing Then
                    ErrorProvider1.SetError(columns(i), "Select column with ledgernames")
                    Exit Sub
                End If
            Next
            ' Throws when no amount column is selected. The empty Catch then skips all of slot 1,
            ' so ledgerName1, LedgerNameType1 and ledgerAmountType1 keep whatever GlobalVariable1
            ' already held.
            GlobalVariable1.LedgerAmount1 = cb_CrAmt_AdLeg.SelectedItem.ToString()
            ' If neither radio button is checked, ledgerAmountType1 is left unchanged rather than
            ' cleared.
            If RB_Ledger1_Cr.Checked Then
                GlobalVariable1.ledgerAmountType1 = "cr"
            ElseIf RB_Ledger1_Dr.Checked Then
                GlobalVariable1.ledgerAmountType1 = "dr"
            End If
            ' The name source is chosen by priority: ticked column option, then the header
            ' checkbox, then ConnectTally_Status, then the text box. LedgerNameType1 records which
            ' of these supplied ledgerName1.
            If chk_GSTSalesOPtion.Checked = True Then
                ' A column is always selected here; the check at the top of this slot stops
                ' the click otherwise.
                GlobalVariable1.ledgerName1 = cb_GSTSales.SelectedItem.ToString()
                GlobalVariable1.LedgerNameType1 = "columnwithledgernames"
            ElseIf chk_GSTSalesasHeader.Checked = True Then
                ' Header mode reuses the amount column's own text as the name, so ledgerName1 ends
                ' up equal to LedgerAmount1.
                GlobalVariable1.ledgerName1 = cb_CrAmt_AdLeg.SelectedItem.ToString()
                GlobalVariable1.LedgerNameType1 = "headerasledgername"
            Else
                ' This is an exact string comparison with "Yes"; any other value, "yes" included,
                ' takes the text-box branch.
                If GlobalVariable1.ConnectTally_Status = "Yes" Then
                    Try
                        ' Falls back to the typed Text when nothing is selected, matching the
                        ' duplicate check above. Example: status "Yes", no box ticked, nothing
                        ' selected and "Sales" typed gives ledgerName1 = "Sales".
                        GlobalVariable1.ledgerName1 = cb_GSTSales.SelectedItem.ToString()
                    Catch ex As Exception
                        GlobalVariable1.ledgerName1 = cb_GSTSales.Text
                    End Try
                    ' The type stored here is "headerasledgername", the same string the header
                    ' checkbox branch stores.
                    GlobalVariable1.LedgerNameType1 = "headerasledgername"
                Else
                    ' Blank text is stored as it is. The duplicate check only kept blanks out of
                    ' its list; it did not reject them.
                    GlobalVariable1.ledgerName1 = txt_GSTSales.Text
                    GlobalVariable1.LedgerNameType1 = "textboxvalue"
                End If

            End If
        Catch ex As Exception
        End Try

        Try
            ' Slot 2 follows slot 1's shape with the IGST controls. A missing amount selection
            ' skips only this slot.
            GlobalVariable1.LedgerAmount2 = cb_IGSTAmt_AdLeg.SelectedItem.ToString()
            If RB_Ledger2_Cr.Checked Then
                GlobalVariable1.ledgerAmountType2 = "cr"
            ElseIf RB_Ledger2_Dr.Checked Then
                GlobalVariable1.ledgerAmountType2 = "dr"
            End If
            If chk_IGSTOPtion.Checked = True Then
                ' When this line is reached, the amount was read, so the loop above has already
                ' made sure a column is selected.
                GlobalVariable1.ledgerName2 = cb_IGSTLedger.SelectedItem.ToString()
                GlobalVariable1.LedgerNameType2 = "columnwithledgernames"
            ElseIf chk_IGSTAsLedger.Checked = True Then
                GlobalVariable1.ledgerName2 = cb_IGSTAmt_AdLeg.SelectedItem.ToString()
                GlobalVariable1.LedgerNameType2 = "headerasledgername"
            Else
                ' With no checkbox ticked, the name comes from cb_IGSTLedger or txt_IGSTLedger, as
                ' in slot 1.
                If GlobalVariable1.ConnectTally_Status = "Yes" Then
                    Try
                        GlobalVariable1.ledgerName2 = cb_IGSTLedger.SelectedItem.ToString()
                    Catch ex As Exception
                        GlobalVariable1.ledgerName2 = cb_IGSTLedger.Text
                    End Try
                    GlobalVariable1.LedgerNameType2 = "headerasledgername"
                Else
                    GlobalVariable1.ledgerName2 = txt_IGSTLedger.Text
                    GlobalVariable1.LedgerNameType2 = "textboxvalue"
                End If
            End If
        Catch ex As Exception
        End Try
        Try
            ' Slot 3 uses the CGST controls. Its stores are skipped as a whole if cb_CGSTAmt_AdLeg
            ' has no selection.
            GlobalVariable1.LedgerAmount3 = cb_CGSTAmt_AdLeg.SelectedItem.ToString()
            If RB_Ledger3_Cr.Checked Then
                GlobalVariable1.ledgerAmountType3 = "cr"
            ElseIf RB_Ledger3_Dr.Checked Then
                GlobalVariable1.ledgerAmountType3 = "dr"
            End If
            If chk_CGSTOption.Checked = True Then
                GlobalVariable1.ledgerName3 = cb_CGSTLedger.SelectedItem.ToString()
                GlobalVariable1.LedgerNameType3 = "columnwithledgernames"
            ElseIf chk_CGSTasHeader.Checked = True Then
                ' Header mode stores the amount column text as ledgerName3.
                GlobalVariable1.ledgerName3 = cb_CGSTAmt_AdLeg.SelectedItem.ToString()
                GlobalVariable1.LedgerNameType3 = "headerasledgername"
            Else
                If GlobalVariable1.ConnectTally_Status = "Yes" Then
                    Try
                        GlobalVariable1.ledgerName3 = cb_CGSTLedger.SelectedItem.ToString()
                    Catch ex As Exception
                        GlobalVariable1.ledgerName3 = cb_CGSTLedger.Text
                    End Try
                    GlobalVariable1.LedgerNameType3 = "headerasledgername"
                Else
                    GlobalVariable1.ledgerName3 = txt_CGSTLedger.Text
                    GlobalVariable1.LedgerNameType3 = "textboxvalue"
                End If
            End If
        Catch ex As Exception
        End Try

        Try
            ' Slot 4 uses the SGST controls, and the radio buttons decide ledgerAmountType4 in the
            ' same way.
            GlobalVariable1.LedgerAmount4 = cb_SGSTAmt_AdLeg.SelectedItem.ToString()
            If RB_Ledger4_Cr.Checked Then
                GlobalVariable1.ledgerAmountType4 = "cr"
            ElseIf RB_Ledger4_Dr.Checked Then
                GlobalVariable1.ledgerAmountType4 = "dr"
            End If
            If chk_SGSTOption.Checked = True Then
                GlobalVariable1.ledgerName4 = cb_SGSTLedger.SelectedItem.ToString()
                GlobalVariable1.LedgerNameType4 = "columnwithledgernames"
            ElseIf chk_SGSTAsLedger.Checked = True Then
                GlobalVariable1.ledgerName4 = cb_SGSTAmt_AdLeg.SelectedItem.ToString()
                GlobalVariable1.LedgerNameType4 = "headerasledgername"
            Else
                If GlobalVariable1.ConnectTally_Status = "Yes" Then
                    Try
                        GlobalVariable1.ledgerName4 = cb_SGSTLedger.SelectedItem.ToString()
                    Catch ex As Exception
                        GlobalVariable1.ledgerName4 = cb_SGSTLedger.Text
                    End Try
                    GlobalVariable1.LedgerNameType4 = "headerasledgername"
                Else
                    ' Without ConnectTally_Status "Yes", the text box value is stored, even when
                    ' empty.
                    GlobalVariable1.ledgerName4 = txt_SGSTLedger.Text
                    GlobalVariable1.LedgerNameType4 = "textboxvalue"
                End If
            End If
        Catch ex As Exception
        End Try

        Try
            ' Slot 5 pairs the cess amount and ledger controls with chk_OthersOption, the same
            ' pairing used at index 4 of the check loop.
            GlobalVariable1.LedgerAmount5 = cb_CessAmt_AdLeg.SelectedItem.ToString()
            If RB_Ledger5_Cr.Checked Then
                GlobalVariable1.ledgerAmountType5 = "cr"
            ElseIf RB_Ledger5_Dr.Checked Then
                GlobalVariable1.ledgerAmountType5 = "dr"
            End If
            ' chk_OthersOption takes priority over chk_CessAsHeader when both are ticked.
            If chk_OthersOption.Checked = True Then
                GlobalVariable1.ledgerName5 = cb_CessLedger.SelectedItem.ToString()
                GlobalVariable1.LedgerNameType5 = "columnwithledgernames"
            ElseIf chk_CessAsHeader.Checked = True Then
                GlobalVariable1.ledgerName5 = cb_CessAmt_AdLeg.SelectedItem.ToString()
                GlobalVariable1.LedgerNameType5 = "headerasledgername"
            Else
                If GlobalVariable1.ConnectTally_Status = "Yes" Then
                    Try
                        GlobalVariable1.ledgerName5 = cb_CessLedger.SelectedItem.ToString()
                    Catch ex As Exception
                        GlobalVariable1.ledgerName5 = cb_CessLedger.Text
                    End Try
                    GlobalVariable1.LedgerNameType5 = "headerasledgername"
                Else
                    GlobalVariable1.ledgerName5 = txt_CessLedger.Text
                    GlobalVariable1.LedgerNameType5 = "textboxvalue"
                End If
            End If
        Catch ex As Exception
        End Try

        Try
            ' Slot 6 stores the discount controls into the sixth set of fields.
            GlobalVariable1.LedgerAmount6 = cb_discountAmt_AdLeg.SelectedItem.ToString()
            If RB_Ledger6_Cr.Checked Then
                GlobalVariable1.ledgerAmountType6 = "cr"
            ElseIf RB_Ledger6_Dr.Checked Then
                GlobalVariable1.ledgerAmountType6 = "dr"
            End If
            If chk_discountOption.Checked = True Then
                GlobalVariable1.ledgerName6 = cb_discountLedger.SelectedItem.ToString()
                GlobalVariable1.LedgerNameType6 = "columnwithledgernames"
            ElseIf chk_discountAsHeader.Checked = True Then
                GlobalVariable1.ledgerName6 = cb_discountAmt_AdLeg.SelectedItem.ToString()
                GlobalVariable1.LedgerNameType6 = "headerasledgername"
            Else
                ' The fallback reads cb_discountLedger; the text box is used only when
                ' ConnectTally_Status is not "Yes".
                If GlobalVariable1.ConnectTally_Status = "Yes" Then
                    Try
                        GlobalVariable1.ledgerName6 = cb_discountLedger.SelectedItem.ToString()
                    Catch ex As Exception
                        GlobalVariable1.ledgerName6 = cb_discountLedger.Text
                    End Try
                    GlobalVariable1.LedgerNameType6 = "headerasledgername"
                Else
                    GlobalVariable1.ledgerName6 = txt_DiscountLedger.Text
                    GlobalVariable1.LedgerNameType6 = "textboxvalue"
                End If
            End If
        Catch ex As Exception
        End Try


        Try
            ' Slots 7 to 10 pair Cbo_LedgerNameAmtN with Chk_LedgerNameN and Chk_LedgerNameAmtN,
            ' and store into fields 7 to 10.
            GlobalVariable1.LedgerAmount7 = Cbo_LedgerNameAmt1.SelectedItem.ToString()
            If RB_Ledger7_Cr.Checked Then
                GlobalVariable1.ledgerAmountType7 = "cr"
            ElseIf RB_Ledger7_Dr.Checked Then
                GlobalVariable1.ledgerAmountType7 = "dr"
            End If
            ' Chk_LedgerName1 is index 6 of the check loop, so its column combo is known to be
            ' selected here.
            If Chk_LedgerName1.Checked = True Then
                GlobalVariable1.ledgerName7 = Cbo_LedgerName1.SelectedItem.ToString()
                GlobalVariable1.LedgerNameType7 = "columnwithledgernames"
            ElseIf Chk_LedgerNameAmt1.Checked = True Then
                GlobalVariable1.ledgerName7 = Cbo_LedgerNameAmt1.SelectedItem.ToString()
                GlobalVariable1.LedgerNameType7 = "headerasledgername"
            Else
                ' The same fallback applies: a selected or typed Cbo_LedgerName1 value if the
                ' status is "Yes", otherwise Txt_LedgerName1.
                If GlobalVariable1.ConnectTally_Status = "Yes" Then
                    Try
                        GlobalVariable1.ledgerName7 = Cbo_LedgerName1.SelectedItem.ToString()
                    Catch ex As Exception
                        GlobalVariable1.ledgerName7 = Cbo_LedgerName1.Text
                    End Try
                    GlobalVariable1.LedgerNameType7 = "headerasledgername"
                Else
                    GlobalVariable1.ledgerName7 = Txt_LedgerName1.Text
                    GlobalVariable1.LedgerNameType7 = "textboxvalue"
                End If

            End If
        Catch ex As Exception
        End Try


        Try
            ' Slot 8 follows the same rules with the second set of LedgerName controls.
            GlobalVariable1.LedgerAmount8 = Cbo_LedgerNameAmt2.SelectedItem.ToString()
            If RB_Ledger8_Cr.Checked Then
                GlobalVariable1.ledgerAmountType8 = "cr"
            ElseIf RB_Ledger8_Dr.Checked Then
                GlobalVariable1.ledgerAmountType8 = "dr"
            End If
            If Chk_LedgerName2.Checked = True Then
                GlobalVariable1.ledgerName8 = Cbo_LedgerName2.SelectedItem.ToString()
                GlobalVariable1.LedgerNameType8 = "columnwithledgernames"
            ElseIf Chk_LedgerNameAmt2.Checked = True Then
                GlobalVariable1.ledgerName8 = Cbo_LedgerNameAmt2.SelectedItem.ToString()
                GlobalVariable1.LedgerNameType8 = "headerasledgername"
            Else
                If GlobalVariable1.ConnectTally_Status = "Yes" Then
                    Try
                        GlobalVariable1.ledgerName8 = Cbo_LedgerName2.SelectedItem.ToString()
                    Catch ex As Exception
                        GlobalVariable1.ledgerName8 = Cbo_LedgerName2.Text
                    End Try
                    GlobalVariable1.LedgerNameType8 = "headerasledgername"
                Else
                    GlobalVariable1.ledgerName8 = Txt_LedgerName2.Text
                    GlobalVariable1.LedgerNameType8 = "textboxvalue"
                End If

            End If
        Catch ex As Exception
        End Try


        Try
            ' Slot 9 follows the same rules. The empty Catch keeps a missing amount from stopping
            ' slot 10.
            GlobalVariable1.LedgerAmount9 = Cbo_LedgerNameAmt3.SelectedItem.ToString()
            If RB_Ledger9_Cr.Checked Then
                GlobalVariable1.ledgerAmountType9 = "cr"
            ElseIf RB_Ledger9_Dr.Checked Then
                GlobalVariable1.ledgerAmountType9 = "dr"
            End If
            If Chk_LedgerName3.Checked = True Then
                GlobalVariable1.ledgerName9 = Cbo_LedgerName3.SelectedItem.ToString()
                GlobalVariable1.LedgerNameType9 = "columnwithledgernames"
            ElseIf Chk_LedgerNameAmt3.Checked = True Then
                GlobalVariable1.ledgerName9 = Cbo_LedgerNameAmt3.SelectedItem.ToString()
                GlobalVariable1.LedgerNameType9 = "headerasledgername"
            Else
                If GlobalVariable1.ConnectTally_Status = "Yes" Then
                    Try
                        GlobalVariable1.ledgerName9 = Cbo_LedgerName3.SelectedItem.ToString()
                    Catch ex As Exception

                        GlobalVariable1.ledgerName9 = Cbo_LedgerName3.Text
                    End Try
                    GlobalVariable1.LedgerNameType9 = "headerasledgername"
                Else
                    GlobalVariable1.ledgerName9 = Txt_LedgerName3.Text
                    GlobalVariable1.LedgerNameType9 = "textboxvalue"
                End If

            End If
        Catch ex As Exception
        End Try
        Try
            ' Slot 10, the last store block. Its failure affects only its own fields.
            GlobalVariable1.LedgerAmount10 = Cbo_LedgerNameAmt4.SelectedItem.ToString()
            If RB_Ledger10_Cr.Checked Then
                GlobalVariable1.ledgerAmountType10 = "cr"
            ElseIf RB_Ledger10_Dr.Checked Then
                GlobalVariable1.ledgerAmountType10 = "dr"
            End If
            If Chk_LedgerName4.Checked = True Then
                GlobalVariable1.ledgerName10 = Cbo_LedgerName4.SelectedItem.ToString()
                GlobalVariable1.LedgerNameType10 = "columnwithledgernames"
            ElseIf Chk_LedgerNameAmt4.Checked = True Then
                GlobalVariable1.ledgerName10 = Cbo_LedgerNameAmt4.SelectedItem.ToString()
                GlobalVariable1.LedgerNameType10 = "headerasledgername"
            Else
                If GlobalVariable1.ConnectTally_Status = "Yes" Then
                    Try
                        GlobalVariable1.ledgerName10 = Cbo_LedgerName4.SelectedItem.ToString()
                    Catch ex As Exception
                        GlobalVariable1.ledgerName10 = Cbo_LedgerName4.Text
                    End Try
                    GlobalVariable1.LedgerNameType10 = "headerasledgername"
                Else
                    GlobalVariable1.ledgerName10 = Txt_LedgerName4.Text
                    GlobalVariable1.LedgerNameType10 = "textboxvalue"
                End If
            End If
        Catch ex As Exception
        End Try
        ' Reached only when no check returned. The form closes even if some slots were skipped, so
        ' GlobalVariable1 may hold new values for some slots and earlier values for others.
        Close()
    End Sub

End Class
