' Validates and stores the ledger mapping chosen in this dialog when OK is clicked. There are up
' to ten ledgers: credit, IGST, CGST, SGST, cess, discount and four extra ones, each pairing an
' amount column with a ledger-name source and a credit or debit side. Control runs top to bottom
' through one handler: an optional copy of dropdown text into the text boxes, a rebuild of the
' round-off column list, three distinctness checks on separate lists, and a completeness check,
' each stopping at the first failure. Only when every check passes does it write the per-ledger
' fields and the paired lists SerJv_Cr1 and SerJv_Cr2, close the form and set btnAddCr. All
' results live in fields and lists declared outside this handler, so the order of these steps
' decides what they hold after a click.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports PRISAREX_GRD
Imports System.Drawing.Printing
Imports PRISAREX_PF

Partial Public Class Frm_ServiceJrnl_AdditionalLedgers_Cr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When OK is pressed, this handler rebuilds the round-off list and rejects duplicate or
    ''' missing selections by marking the control and returning. It then stores each of the ten
    ''' ledgers' amount column, credit or debit side, name and name source, and closes the dialog.
    ''' </summary>
    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        ' Once the ledgers are read from the package, Load hides the text boxes. The ledgers
        ' picked in the dropdowns then stand as the typed names for the checks and the slots.
        If ConnectTally_Status = "Yes" AndAlso Not txt_GSTSales.Visible Then
            ' The combo Text property is copied here, not SelectedItem, so whatever each dropdown
            ' displays becomes the text-box value that the typed-name check and text-box mode use
            ' later. The gate reads only txt_GSTSales.Visible, so either all ten copies happen or
            ' none do.
            txt_GSTSales.Text = cb_GSTSales.Text : txt_IGSTLedger.Text = cb_IGSTLedger.Text
            txt_CGSTLedger.Text = cb_CGSTLedger.Text : txt_SGSTLedger.Text = cb_SGSTLedger.Text
            ' Each pair is independent, so the order of the assignments on these lines does not
            ' matter. Every box listed here is later read both by the typed-name distinctness
            ' check and by text-box mode in the store section.
            txt_CessLedger.Text = cb_CessLedger.Text : txt_DiscountLedger.Text = cb_discountLedger.Text
            Txt_LedgerName1.Text = Cbo_LedgerName1.Text : Txt_LedgerName2.Text = Cbo_LedgerName2.Text
            Txt_LedgerName3.Text = Cbo_LedgerName3.Text : Txt_LedgerName4.Text = Cbo_LedgerName4.Text
        End If
        ' The round-off list is rebuilt on every click, before any check. It is therefore
        ' refreshed even when a later check rejects the input and the dialog stays open.
        Try
            'for round off.
            Ary_RoundOff4ServiceJVs.Clear()
            ' A combo with no selection is skipped, as is an empty string; the placeholder text is
            ' added like any column name.
            If cb_CrAmt_AdLeg.SelectedItem Is Nothing OrElse cb_CrAmt_AdLeg.SelectedItem.ToString = "" Then
            Else
                ' The list order is fixed: credit, IGST, CGST, SGST, cess, discount, then the four
                ' extra columns, with unselected combos closed up. For example, with only the
                ' credit and CGST combos set, the list holds two names, credit first. Duplicates
                ' are not filtered here, so a column picked twice appears twice even though the
                ' check below then rejects that click.
                Ary_RoundOff4ServiceJVs.Add(cb_CrAmt_AdLeg.SelectedItem.ToString)
            End If
            ' These tests check for Nothing before calling ToString, so an unselected combo raises
            ' no exception and every combo is visited. The later sections instead rely on a caught
            ' exception to skip an unselected combo.
            If cb_IGSTAmt_AdLeg.SelectedItem Is Nothing OrElse cb_IGSTAmt_AdLeg.SelectedItem.ToString = "" Then
            Else
                Ary_RoundOff4ServiceJVs.Add(cb_IGSTAmt_AdLeg.SelectedItem.ToString)
            End If
            If cb_CGSTAmt_AdLeg.SelectedItem Is Nothing OrElse cb_CGSTAmt_AdLeg.SelectedItem.ToString = "" Then
            Else
                Ary_RoundOff4ServiceJVs.Add(cb_CGSTAmt_AdLeg.SelectedItem.ToString)
            End If
            If cb_SGSTAmt_AdLeg.SelectedItem Is Nothing OrElse cb_SGSTAmt_AdLeg.SelectedItem.ToString = "" Then
            Else
                Ary_RoundOff4ServiceJVs.Add(cb_SGSTAmt_AdLeg.SelectedItem.ToString)
            End If
            If cb_CessAmt_AdLeg.SelectedItem Is Nothing OrElse cb_CessAmt_AdLeg.SelectedItem.ToString = "" Then
            Else
                Ary_RoundOff4ServiceJVs.Add(cb_CessAmt_AdLeg.SelectedItem.ToString)
            End If
            If cb_discountAmt_AdLeg.SelectedItem Is Nothing OrElse cb_discountAmt_AdLeg.SelectedItem.ToString = "" Then
            Else
                Ary_RoundOff4ServiceJVs.Add(cb_discountAmt_AdLeg.SelectedItem.ToString)
            End If
            If Cbo_LedgerNameAmt1.SelectedItem Is Nothing OrElse Cbo_LedgerNameAmt1.SelectedItem.ToString = "" Then
            Else
                Ary_RoundOff4ServiceJVs.Add(Cbo_LedgerNameAmt1.SelectedItem.ToString)
            End If
            If Cbo_LedgerNameAmt2.SelectedItem Is Nothing OrElse Cbo_LedgerNameAmt2.SelectedItem.ToString = "" Then
            Else
                Ary_RoundOff4ServiceJVs.Add(Cbo_LedgerNameAmt2.SelectedItem.ToString)
            End If
            If Cbo_LedgerNameAmt3.SelectedItem Is Nothing OrElse Cbo_LedgerNameAmt3.SelectedItem.ToString = "" Then
            Else
                Ary_RoundOff4ServiceJVs.Add(Cbo_LedgerNameAmt3.SelectedItem.ToString)
            End If
            If Cbo_LedgerNameAmt4.SelectedItem Is Nothing OrElse Cbo_LedgerNameAmt4.SelectedItem.ToString = "" Then
            Else
                Ary_RoundOff4ServiceJVs.Add(Cbo_LedgerNameAmt4.SelectedItem.ToString)
            End If
        Catch ex As Exception

        End Try
        ' Only the first problem found is shown. Each check below marks one control and returns,
        ' which keeps the dialog open.
        ErrorProvider1.Clear()

        ' The outer Try only catches what the inner ones let through. An Exit Sub inside any of
        ' them still leaves the handler at once, since Exit Sub is not an exception.
        Try
            ' Amount columns picked for different ledgers must differ. Each combo has its own Try,
            ' so one with no selection is skipped and the checks go on. Contains uses exact,
            ' case-sensitive string equality.
            Dim ary_Selection As New ArrayList
            Try
                ' With no selection, SelectedItem is Nothing and ToString raises a
                ' NullReferenceException that the empty Catch swallows, so nothing is added for
                ' that combo. The first combo can never fail Contains, because the list is still
                ' empty when it is checked.
                Dim str As String = cb_CrAmt_AdLeg.SelectedItem.ToString
                If str <> "----Select the column----" AndAlso ary_Selection.Contains(str) Then
                    ErrorProvider1.SetError(cb_CrAmt_AdLeg, "Selected specific amount column for ledgernames already exist")
                    ' Exit Sub leaves the whole handler, not just this Try, so nothing after it
                    ' runs and btnAddCr is not set.
                    Exit Sub
                Else
                    ' The placeholder is added to the list as well, but every test exempts the
                    ' placeholder before calling Contains. For example, with credit and IGST both
                    ' left on the placeholder, IGST's condition is false, so the placeholder is
                    ' simply added a second time and no error is shown.
                    ary_Selection.Add(cb_CrAmt_AdLeg.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try

            Try
                Dim str As String = cb_IGSTAmt_AdLeg.SelectedItem.ToString
                ' The error goes on the later control in the check order. For example, the same
                ' column chosen in cb_CrAmt_AdLeg and cb_IGSTAmt_AdLeg marks cb_IGSTAmt_AdLeg.
                If str <> "----Select the column----" AndAlso ary_Selection.Contains(str) Then
                    ErrorProvider1.SetError(cb_IGSTAmt_AdLeg, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    ary_Selection.Add(cb_IGSTAmt_AdLeg.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try

            Try
                ' Worked case: credit is A, IGST is on the placeholder and CGST is A. The list
                ' then holds A and the placeholder, A is found, cb_CGSTAmt_AdLeg is marked, and
                ' the handler returns before SGST is looked at. No ledger field or pair list is
                ' changed on that click.
                Dim str As String = cb_CGSTAmt_AdLeg.SelectedItem.ToString
                If str <> "----Select the column----" AndAlso ary_Selection.Contains(str) Then
                    ErrorProvider1.SetError(cb_CGSTAmt_AdLeg, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    ary_Selection.Add(cb_CGSTAmt_AdLeg.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try

            Try
                Dim str As String = cb_SGSTAmt_AdLeg.SelectedItem.ToString
                If str <> "----Select the column----" AndAlso ary_Selection.Contains(str) Then
                    ErrorProvider1.SetError(cb_SGSTAmt_AdLeg, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    ary_Selection.Add(cb_SGSTAmt_AdLeg.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try

            Try
                Dim str As String = cb_CessAmt_AdLeg.SelectedItem.ToString
                If str <> "----Select the column----" AndAlso ary_Selection.Contains(str) Then
                    ErrorProvider1.SetError(cb_CessAmt_AdLeg, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    ary_Selection.Add(cb_CessAmt_AdLeg.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try

            Try
                Dim str As String = cb_discountAmt_AdLeg.SelectedItem.ToString
                If str <> "----Select the column----" AndAlso ary_Selection.Contains(str) Then
                    ErrorProvider1.SetError(cb_discountAmt_AdLeg, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    ary_Selection.Add(cb_discountAmt_AdLeg.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try

            Try
                ' The four extra amount combos are checked against the same list as the six named
                ' ones. Cbo_LedgerNameAmt1 therefore cannot reuse the column already chosen for
                ' discount, cess or any other named ledger.
                Dim str As String = Cbo_LedgerNameAmt1.SelectedItem.ToString
                If str <> "----Select the column----" AndAlso ary_Selection.Contains(str) Then
                    ErrorProvider1.SetError(Cbo_LedgerNameAmt1, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    ary_Selection.Add(Cbo_LedgerNameAmt1.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try

            Try
                Dim str As String = Cbo_LedgerNameAmt2.SelectedItem.ToString
                If str <> "----Select the column----" AndAlso ary_Selection.Contains(str) Then
                    ErrorProvider1.SetError(Cbo_LedgerNameAmt2, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    ary_Selection.Add(Cbo_LedgerNameAmt2.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try

            Try
                Dim str As String = Cbo_LedgerNameAmt3.SelectedItem.ToString
                If str <> "----Select the column----" AndAlso ary_Selection.Contains(str) Then
                    ErrorProvider1.SetError(Cbo_LedgerNameAmt3, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    ary_Selection.Add(Cbo_LedgerNameAmt3.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try

            Try
                Dim str As String = Cbo_LedgerNameAmt4.SelectedItem.ToString
                If str <> "----Select the column----" AndAlso ary_Selection.Contains(str) Then
                    ErrorProvider1.SetError(Cbo_LedgerNameAmt4, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    ary_Selection.Add(Cbo_LedgerNameAmt4.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
        'check duplicate option.
        Try
            ' Ledger-name columns are checked against a separate list. A ledger-name column may
            ' therefore share its name with an amount column picked above.
            Dim ary_Selection As New ArrayList
            ' The ledger-name combos are compared whether or not their option box is checked, so a
            ' leftover selection in an unused combo can still block OK. For example, cb_GSTSales
            ' and cb_IGSTLedger both set to column X, with chk_IGSTOPtion unchecked, still marks
            ' cb_IGSTLedger.
            Try
                ' This group uses a different error text from the amount group. The message beside
                ' the marked control therefore tells which of the two lists clashed.
                Dim str As String = cb_GSTSales.SelectedItem.ToString
                If str <> "----Select the column----" AndAlso ary_Selection.Contains(str) Then
                    ErrorProvider1.SetError(cb_GSTSales, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    ary_Selection.Add(cb_GSTSales.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try

            Try
                Dim str As String = cb_IGSTLedger.SelectedItem.ToString
                If str <> "----Select the column----" AndAlso ary_Selection.Contains(str) Then
                    ErrorProvider1.SetError(cb_IGSTLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    ary_Selection.Add(cb_IGSTLedger.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try


            Try
                Dim str As String = cb_CGSTLedger.SelectedItem.ToString
                If str <> "----Select the column----" AndAlso ary_Selection.Contains(str) Then
                    ErrorProvider1.SetError(cb_CGSTLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    ary_Selection.Add(cb_CGSTLedger.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try

            Try
                Dim str As String = cb_SGSTLedger.SelectedItem.ToString
                If str <> "----Select the column----" AndAlso ary_Selection.Contains(str) Then
                    ErrorProvider1.SetError(cb_SGSTLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    ary_Selection.Add(cb_SGSTLedger.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try

            Try
                Dim str As String = cb_CessLedger.SelectedItem.ToString
                If str <> "----Select the column----" AndAlso ary_Selection.Contains(str) Then
                    ErrorProvider1.SetError(cb_CessLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    ary_Selection.Add(cb_CessLedger.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try


            Try
                Dim str As String = cb_discountLedger.SelectedItem.ToString
                If str <> "----Select the column----" AndAlso ary_Selection.Contains(str) Then
                    ErrorProvider1.SetError(cb_discountLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    ary_Selection.Add(cb_discountLedger.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try

            ' Cbo_LedgerName1 to 4 join the same list after the six named combos. A clash between
            ' cb_CessLedger and Cbo_LedgerName3, for instance, marks Cbo_LedgerName3, the later
            ' one in this order.
            Try
                Dim str As String = Cbo_LedgerName1.SelectedItem.ToString
                If str <> "----Select the column----" AndAlso ary_Selection.Contains(str) Then
                    ErrorProvider1.SetError(Cbo_LedgerName1, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    ary_Selection.Add(Cbo_LedgerName1.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try

            Try
                Dim str As String = Cbo_LedgerName2.SelectedItem.ToString
                If str <> "----Select the column----" AndAlso ary_Selection.Contains(str) Then
                    ErrorProvider1.SetError(Cbo_LedgerName2, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    ary_Selection.Add(Cbo_LedgerName2.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try

            Try
                Dim str As String = Cbo_LedgerName3.SelectedItem.ToString
                If str <> "----Select the column----" AndAlso ary_Selection.Contains(str) Then
                    ErrorProvider1.SetError(Cbo_LedgerName3, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    ary_Selection.Add(Cbo_LedgerName3.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try

            Try
                Dim str As String = Cbo_LedgerName4.SelectedItem.ToString
                If str <> "----Select the column----" AndAlso ary_Selection.Contains(str) Then
                    ErrorProvider1.SetError(Cbo_LedgerName4, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    ary_Selection.Add(Cbo_LedgerName4.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try

        ' Typed ledger names must also be distinct. Blank or all-space boxes are never added, so
        ' any number of boxes may be left empty. Non-blank text is stored untrimmed, so names that
        ' differ only by surrounding spaces do not count as duplicates.
        Try
            ' This third list is separate from both combo lists, so a typed name may equal a
            ' column name picked in either combo group. Unlike the combo checks, no placeholder
            ' text is exempted here, so any two equal non-blank texts clash.
            Dim ary_Selection As New ArrayList
            Try
                ' Each box is read whether or not its ledger is in text-box mode, so stale text in
                ' the box of a ledger that uses a column or header still counts. For example,
                ' txt_GSTSales and txt_IGSTLedger both holding Sales marks txt_IGSTLedger even
                ' when IGST is in column mode.
                Dim str As String = txt_GSTSales.Text
                ' Contains runs before the blank test, and a box is compared before it is added,
                ' so its own text is never counted against it. Since blanks are never added, an
                ' empty box cannot match anything.
                If ary_Selection.Contains(str) Then
                    ErrorProvider1.SetError(txt_GSTSales, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(txt_GSTSales.Text) = "" Then
                    Else
                        ary_Selection.Add(txt_GSTSales.Text)
                    End If

                End If
            Catch ex As Exception

            End Try

            Try
                Dim str As String = txt_IGSTLedger.Text
                If ary_Selection.Contains(str) Then
                    ErrorProvider1.SetError(txt_IGSTLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(txt_IGSTLedger.Text) = "" Then
                    Else
                        ary_Selection.Add(txt_IGSTLedger.Text)
                    End If
                End If
            Catch ex As Exception

            End Try


            Try
                Dim str As String = txt_CGSTLedger.Text
                If ary_Selection.Contains(str) Then
                    ErrorProvider1.SetError(txt_CGSTLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else

                    If Trim(txt_CGSTLedger.Text) = "" Then
                    Else
                        ary_Selection.Add(txt_CGSTLedger.Text)
                    End If
                End If
            Catch ex As Exception

            End Try

            Try
                Dim str As String = txt_SGSTLedger.Text
                If ary_Selection.Contains(str) Then
                    ErrorProvider1.SetError(txt_SGSTLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else

                    If Trim(txt_SGSTLedger.Text) = "" Then
                    Else
                        ary_Selection.Add(txt_SGSTLedger.Text)
                    End If
                End If
            Catch ex As Exception

            End Try

            Try
                Dim str As String = txt_CessLedger.Text
                If ary_Selection.Contains(str) Then
                    ErrorProvider1.SetError(txt_CessLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else

                    If Trim(txt_CessLedger.Text) = "" Then
                    Else
                        ary_Selection.Add(txt_CessLedger.Text)
                    End If
                End If
            Catch ex As Exception

            End Try

            Try
                Dim str As String = txt_DiscountLedger.Text
                If ary_Selection.Contains(str) Then
                    ErrorProvider1.SetError(txt_DiscountLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(txt_DiscountLedger.Text) = "" Then
                    Else
                        ary_Selection.Add(txt_DiscountLedger.Text)
                    End If

                End If
            Catch ex As Exception

            End Try

            ' The extra-ledger boxes are compared against the six named boxes too. A name typed
            ' for ledger 7 must therefore differ from every non-blank box checked above it.
            Try
                Dim str As String = Txt_LedgerName1.Text
                If ary_Selection.Contains(str) Then
                    ErrorProvider1.SetError(Txt_LedgerName1, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(Txt_LedgerName1.Text) = "" Then
                    Else
                        ary_Selection.Add(Txt_LedgerName1.Text)
                    End If

                End If
            Catch ex As Exception

            End Try

            Try
                Dim str As String = Txt_LedgerName2.Text
                If ary_Selection.Contains(str) Then
                    ErrorProvider1.SetError(Txt_LedgerName2, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(Txt_LedgerName2.Text) = "" Then
                    Else
                        ary_Selection.Add(Txt_LedgerName2.Text)
                    End If

                End If
            Catch ex As Exception

            End Try

            Try
                Dim str As String = Txt_LedgerName3.Text
                If ary_Selection.Contains(str) Then
                    ErrorProvider1.SetError(Txt_LedgerName3, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(Txt_LedgerName3.Text) = "" Then
                    Else
                        ary_Selection.Add(Txt_LedgerName3.Text)
                    End If

                End If
            Catch ex As Exception

            End Try

            Try
                Dim str As String = Txt_LedgerName4.Text
                If ary_Selection.Contains(str) Then
                    ErrorProvider1.SetError(Txt_LedgerName4, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(Txt_LedgerName4.Text) = "" Then
                    Else
                        ary_Selection.Add(Txt_LedgerName4.Text)
                    End If

                End If
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try

        ' A ledger whose amount combo is Nothing or on the placeholder needs no name at all, so
        ' unused ledgers always pass this section. The section is reached only when all three
        ' distinctness checks have passed.
        Try
            ' An amount column counts as chosen only when its combo has a selection other than the
            ' placeholder. For each chosen column a ledger name must be supplied: from the
            ' ledger-name combo when its option box is checked, from the column header when the
            ' header option is checked, otherwise from the text box.
            If cb_CrAmt_AdLeg.SelectedItem = Nothing Then

            Else
                ' The placeholder is matched by its exact text, so this string has to equal the
                ' item the combos show for no choice.
                If cb_CrAmt_AdLeg.SelectedItem.ToString = "----Select the column----" Then
                Else
                    ' In column mode only the ledger-name combo is tested. The text box and the
                    ' header option are ignored in this branch, even when the box is filled or the
                    ' header option is also checked.
                    If chk_GSTSalesOPtion.Checked = True Then
                        ' SelectedItem is an Object, so this = Nothing test is late-bound. For a
                        ' string item, VB compares Nothing as an empty string, so an empty entry
                        ' also counts as no selection and triggers this error.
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
                        ' When the column option is off, a non-empty text box is required unless
                        ' the header option is checked.
                        If chk_GSTSalesasHeader.Checked = False AndAlso txt_GSTSales.Text = "" Then
                            ' The text is compared untrimmed with an empty string, so a box
                            ' holding only spaces satisfies this test. The typed-name distinctness
                            ' check treats the same box as blank and never adds it to its list.
                            ErrorProvider1.SetError(txt_GSTSales, "Ledgernames as per Tally should be entered")
                            Exit Sub
                        End If
                    End If
                End If
            End If

            ' The IGST column follows the same rule with chk_IGSTOPtion, chk_IGSTAsLedger,
            ' cb_IGSTLedger and txt_IGSTLedger. For example, with an IGST column chosen, both
            ' options off and txt_IGSTLedger empty, txt_IGSTLedger is marked and the handler
            ' returns.
            If cb_IGSTAmt_AdLeg.SelectedItem = Nothing Then

            Else
                If cb_IGSTAmt_AdLeg.SelectedItem.ToString = "----Select the column----" Then
                Else
                    If chk_IGSTOPtion.Checked = True Then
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
                        ' Here chk_IGSTAsLedger plays the header role. The store section uses the
                        ' same box for ledger 2's header mode, so the two sections agree on which
                        ' option excuses an empty text box.
                        If chk_IGSTAsLedger.Checked = False AndAlso txt_IGSTLedger.Text = "" Then
                            ErrorProvider1.SetError(txt_IGSTLedger, "Ledgernames as per Tally should be entered")
                            Exit Sub
                        End If
                    End If

                End If
            End If

            ' Worked case for CGST: a column is chosen, chk_CGSTOption is off, chk_CGSTasHeader is
            ' checked and txt_CGSTLedger is empty. No error is raised, because the header option
            ' excuses the empty box and the column header later supplies the name.
            If cb_CGSTAmt_AdLeg.SelectedItem = Nothing Then

            Else
                If cb_CGSTAmt_AdLeg.SelectedItem.ToString = "----Select the column----" Then
                Else
                    If chk_CGSTOption.Checked = True Then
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

            ' SGST uses chk_SGSTOption for column mode and chk_SGSTAsLedger for header mode. These
            ' are the same two boxes that decide ledger 4's name source when the fields are
            ' stored.
            If cb_SGSTAmt_AdLeg.SelectedItem = Nothing Then

            Else
                If cb_SGSTAmt_AdLeg.SelectedItem.ToString = "----Select the column----" Then
                Else
                    If chk_SGSTOption.Checked = True Then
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

            ' The cess check runs only after the four tax checks above have passed. So when
            ' several ledgers lack names, the first failing one in credit, IGST, CGST, SGST, cess
            ' order is the one marked.
            If cb_CessAmt_AdLeg.SelectedItem = Nothing Then

            Else
                If cb_CessAmt_AdLeg.SelectedItem.ToString = "----Select the column----" Then

                Else
                    ' The cess column's requirement follows chk_OthersOption, cb_CessLedger and
                    ' txt_CessLedger.
                    If chk_OthersOption.Checked = True Then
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
            ' The discount column pairs with chk_discountOption, chk_discountAsHeader,
            ' cb_discountLedger and txt_DiscountLedger, which are the same controls ledger 6 reads
            ' when its fields are stored.
            If cb_discountAmt_AdLeg.SelectedItem = Nothing Then

            Else
                If cb_discountAmt_AdLeg.SelectedItem.ToString = "----Select the column----" Then

                Else
                    If chk_discountOption.Checked = True Then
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
            ' The four extra amount combos pair with Cbo_LedgerName1 to 4 and Txt_LedgerName1 to 4
            ' under the same rule.
            If Cbo_LedgerNameAmt1.SelectedItem = Nothing Then

            Else
                If Cbo_LedgerNameAmt1.SelectedItem.ToString = "----Select the column----" Then

                Else
                    If Chk_LedgerName1.Checked = True Then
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
                        ' In the extra ledgers, Chk_LedgerNameAmt1 is the header option that
                        ' excuses an empty Txt_LedgerName1. Chk_LedgerName1, tested above, selects
                        ' the column mode.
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
                    If Chk_LedgerName2.Checked = True Then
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
                    If Chk_LedgerName3.Checked = True Then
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
            ' This is the last rule. Past it, every check has held, and the store section below
            ' runs with no further early return.
            If Cbo_LedgerNameAmt4.SelectedItem = Nothing Then

            Else
                If Cbo_LedgerNameAmt4.SelectedItem.ToString = "----Select the column----" Then

                Else
                    If Chk_LedgerName4.Checked = True Then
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

        ' Ledgers 1 to 10 come, in order, from the credit, IGST, CGST, SGST, cess and discount
        ' amount combos, then Cbo_LedgerNameAmt1 to 4. Each ledger has its own Try, so a failure
        ' in one does not stop the rest.
        Try
            ' Both lists are cleared before ledger 1 is read. If cb_CrAmt_AdLeg has no selection,
            ' the next read throws and ends this block, but the lists are already empty rather
            ' than still holding pairs from an earlier click.
            SerJv_Cr1.Clear()
            ' Neither list is cleared anywhere else in this handler. A click that fails a check
            ' therefore leaves both lists holding the pairs from the last successful click.
            SerJv_Cr2.Clear()
            'LEDGER NAME - 1.
            LedgerAmount1 = cb_CrAmt_AdLeg.SelectedItem.ToString
            ' If neither radio button is checked, ledgerAmountType1 is not assigned and keeps its
            ' earlier value.
            If RB_Ledger1_Cr.Checked Then
                ' The side is stored as lowercase "cr" or "dr". Cr is tested first, so if both
                ' radio buttons are checked, "cr" is stored. For example, RB_Ledger1_Dr alone
                ' checked gives "dr".
                ledgerAmountType1 = "cr"
            ElseIf RB_Ledger1_Dr.Checked Then
                ledgerAmountType1 = "dr"
            End If

            ' The ledger-name column option wins when it and the header option are both checked.
            ' The text box is used only when neither is checked.
            If chk_GSTSalesOPtion.Checked = True Then
                ' In column mode, ledgerName1 holds the name of the column that carries ledger
                ' names, and ColLedger1 repeats it. For example, cb_GSTSales = Party and
                ' cb_CrAmt_AdLeg = Amount append the pair (Party, Amount). If column mode is on
                ' while the amount combo is on the placeholder, the completeness check is skipped;
                ' an unselected cb_GSTSales then throws here after LedgerAmount1 and the side are
                ' already written.
                ledgerName1 = cb_GSTSales.SelectedItem.ToString
                ' The name source is recorded only as one of three lowercase strings:
                ' columnwithledgernames, headerasledgername or textboxvalue.
                LedgerNameType1 = "columnwithledgernames"
                ColLedger1 = cb_GSTSales.SelectedItem.ToString
                HeadrLedger1 = cb_CrAmt_AdLeg.SelectedItem.ToString
                ' SerJv_Cr1 and SerJv_Cr2 are filled in lockstep, so entry i of one pairs with
                ' entry i of the other. Only column mode and header mode add a pair, never
                ' text-box mode. For example, with ledgers 1 and 3 in column mode and the rest on
                ' text boxes, both lists hold 2 entries: index 0 for ledger 1 and index 1 for
                ' ledger 3. Keep the two Add calls next to each other and after every read that
                ' can throw, so a failure adds to neither list.
                SerJv_Cr1.Add(ColLedger1)
                SerJv_Cr2.Add(HeadrLedger1)
            ElseIf chk_GSTSalesasHeader.Checked = True Then
                ' Header mode uses the amount column's own header text as the ledger name. For
                ' example, a column headed Freight gives ledgerName1 = Freight.
                ledgerName1 = cb_CrAmt_AdLeg.SelectedItem.ToString
                ' In header mode, ledgerName1 and HeadrLedger1 hold the same string, the amount
                ' column's header. The name type is what tells later readers that the header is
                ' the ledger name.
                LedgerNameType1 = "headerasledgername"
                ' In header mode the ledger-name combo is still read; with no selection it gives
                ' an empty name and the pair is still added.
                ColLedger1 = Convert.ToString(cb_GSTSales.SelectedItem)
                HeadrLedger1 = cb_CrAmt_AdLeg.SelectedItem.ToString
                SerJv_Cr1.Add(ColLedger1)
                SerJv_Cr2.Add(HeadrLedger1)
            Else
                ' In text-box mode, ColLedger1 and HeadrLedger1 are not assigned and keep whatever
                ' an earlier click left. For example, a ledger that was in column mode last time
                ' still has its old column in ColLedger1, though the freshly cleared lists no
                ' longer carry it.
                ledgerName1 = txt_GSTSales.Text
                ' The text is stored untrimmed. When ConnectTally_Status is "Yes" and the boxes
                ' are hidden, it is the dropdown text copied into the box at the top of this
                ' handler.
                LedgerNameType1 = "textboxvalue"
            End If
        Catch ex As Exception

        End Try
        'LEDGER NAME - 2.
        Try
            ' Ledger 2 repeats the ledger-1 steps with the IGST controls, using chk_IGSTAsLedger
            ' for header mode.
            LedgerAmount2 = cb_IGSTAmt_AdLeg.SelectedItem.ToString
            ' If cb_IGSTAmt_AdLeg has no selection, the LedgerAmount2 read above throws. None of
            ' ledger 2's fields change, and no pair is added. The Catch then lets ledger 3 proceed
            ' as usual.
            If RB_Ledger2_Cr.Checked Then
                ledgerAmountType2 = "cr"
            ElseIf RB_Ledger2_Dr.Checked Then
                ledgerAmountType2 = "dr"
            End If

            If chk_IGSTOPtion.Checked = True Then
                ' Ledger 2's pair is appended after any pair from ledger 1. If ledger 1 is in
                ' text-box mode, this pair lands at index 0, so a position in the lists cannot be
                ' mapped back to a ledger number without checking each ledger's mode.
                ledgerName2 = cb_IGSTLedger.SelectedItem.ToString
                LedgerNameType2 = "columnwithledgernames"
                ColLedger2 = cb_IGSTLedger.SelectedItem.ToString
                HeadrLedger2 = cb_IGSTAmt_AdLeg.SelectedItem.ToString
                SerJv_Cr1.Add(ColLedger2)
                SerJv_Cr2.Add(HeadrLedger2)
            ElseIf chk_IGSTAsLedger.Checked = True Then
                ledgerName2 = cb_IGSTAmt_AdLeg.SelectedItem.ToString
                LedgerNameType2 = "headerasledgername"
                ColLedger2 = Convert.ToString(cb_IGSTLedger.SelectedItem)
                HeadrLedger2 = cb_IGSTAmt_AdLeg.SelectedItem.ToString
                SerJv_Cr1.Add(ColLedger2)
                SerJv_Cr2.Add(HeadrLedger2)
            Else
                ledgerName2 = txt_IGSTLedger.Text
                LedgerNameType2 = "textboxvalue"
            End If
        Catch ex As Exception

        End Try

        'LEDGER NAME - 3.
        Try
            ' Ledger 3 uses the CGST controls, with chk_CGSTOption for column mode and
            ' chk_CGSTasHeader for header mode, matching the completeness check for the CGST
            ' column.
            LedgerAmount3 = cb_CGSTAmt_AdLeg.SelectedItem.ToString
            If RB_Ledger3_Cr.Checked Then
                ledgerAmountType3 = "cr"
            ElseIf RB_Ledger3_Dr.Checked Then
                ledgerAmountType3 = "dr"
            End If

            If chk_CGSTOption.Checked = True Then
                ledgerName3 = cb_CGSTLedger.SelectedItem.ToString
                LedgerNameType3 = "columnwithledgernames"
                ColLedger3 = cb_CGSTLedger.SelectedItem.ToString
                HeadrLedger3 = cb_CGSTAmt_AdLeg.SelectedItem.ToString
                SerJv_Cr1.Add(ColLedger3)
                SerJv_Cr2.Add(HeadrLedger3)
            ElseIf chk_CGSTasHeader.Checked = True Then
                ledgerName3 = cb_CGSTAmt_AdLeg.SelectedItem.ToString
                LedgerNameType3 = "headerasledgername"
                ColLedger3 = Convert.ToString(cb_CGSTLedger.SelectedItem)
                HeadrLedger3 = cb_CGSTAmt_AdLeg.SelectedItem.ToString
                SerJv_Cr1.Add(ColLedger3)
                SerJv_Cr2.Add(HeadrLedger3)
            Else
                ledgerName3 = txt_CGSTLedger.Text
                LedgerNameType3 = "textboxvalue"
            End If
        Catch ex As Exception

        End Try

        'LEDGER NAME - 4.
        Try
            ' Ledger 4 uses the SGST controls, with chk_SGSTOption for column mode and
            ' chk_SGSTAsLedger for header mode. A failure in this block leaves ledgers 1 to 3
            ' already written.
            LedgerAmount4 = cb_SGSTAmt_AdLeg.SelectedItem.ToString
            If RB_Ledger4_Cr.Checked Then
                ledgerAmountType4 = "cr"
            ElseIf RB_Ledger4_Dr.Checked Then
                ledgerAmountType4 = "dr"
            End If

            If chk_SGSTOption.Checked = True Then
                ledgerName4 = cb_SGSTLedger.SelectedItem.ToString
                LedgerNameType4 = "columnwithledgernames"
                ColLedger4 = cb_SGSTLedger.SelectedItem.ToString
                HeadrLedger4 = cb_SGSTAmt_AdLeg.SelectedItem.ToString
                SerJv_Cr1.Add(ColLedger4)
                SerJv_Cr2.Add(HeadrLedger4)
            ElseIf chk_SGSTAsLedger.Checked = True Then
                ledgerName4 = cb_SGSTAmt_AdLeg.SelectedItem.ToString
                LedgerNameType4 = "headerasledgername"
                ColLedger4 = Convert.ToString(cb_SGSTLedger.SelectedItem)
                HeadrLedger4 = cb_SGSTAmt_AdLeg.SelectedItem.ToString
                SerJv_Cr1.Add(ColLedger4)
                SerJv_Cr2.Add(HeadrLedger4)
            Else
                ledgerName4 = txt_SGSTLedger.Text
                LedgerNameType4 = "textboxvalue"
            End If
        Catch ex As Exception

        End Try

        'LEDGER NAME - 5.
        Try
            ' Ledger 5 takes its column-mode flag from chk_OthersOption and its header-mode flag
            ' from chk_CessAsHeader.
            LedgerAmount5 = cb_CessAmt_AdLeg.SelectedItem.ToString
            If RB_Ledger5_Cr.Checked Then
                ledgerAmountType5 = "cr"
            ElseIf RB_Ledger5_Dr.Checked Then
                ledgerAmountType5 = "dr"
            End If

            ' chk_OthersOption, not a cess-named box, selects column mode for ledger 5. This is
            ' the same box the completeness check used for the cess column.
            If chk_OthersOption.Checked = True Then
                ledgerName5 = cb_CessLedger.SelectedItem.ToString
                LedgerNameType5 = "columnwithledgernames"
                ColLedger5 = cb_CessLedger.SelectedItem.ToString
                HeadrLedger5 = cb_CessAmt_AdLeg.SelectedItem.ToString
                SerJv_Cr1.Add(ColLedger5)
                SerJv_Cr2.Add(HeadrLedger5)
            ElseIf chk_CessAsHeader.Checked = True Then
                ledgerName5 = cb_CessAmt_AdLeg.SelectedItem.ToString
                LedgerNameType5 = "headerasledgername"
                ColLedger5 = Convert.ToString(cb_CessLedger.SelectedItem)
                HeadrLedger5 = cb_CessAmt_AdLeg.SelectedItem.ToString
                SerJv_Cr1.Add(ColLedger5)
                SerJv_Cr2.Add(HeadrLedger5)
            Else
                ledgerName5 = txt_CessLedger.Text
                LedgerNameType5 = "textboxvalue"
            End If
        Catch ex As Exception

        End Try

        'LEDGER NAME - 6.
        Try
            ' Ledger 6 uses the discount controls. Its pair, if any, follows those of ledgers 1 to
            ' 5 that added one.
            LedgerAmount6 = cb_discountAmt_AdLeg.SelectedItem.ToString
            If RB_Ledger6_Cr.Checked Then
                ledgerAmountType6 = "cr"
            ElseIf RB_Ledger6_Dr.Checked Then
                ledgerAmountType6 = "dr"
            End If

            If chk_discountOption.Checked = True Then
                ledgerName6 = cb_discountLedger.SelectedItem.ToString
                LedgerNameType6 = "columnwithledgernames"
                ColLedger6 = cb_discountLedger.SelectedItem.ToString
                HeadrLedger6 = cb_discountAmt_AdLeg.SelectedItem.ToString
                SerJv_Cr1.Add(ColLedger6)
                SerJv_Cr2.Add(HeadrLedger6)
            ElseIf chk_discountAsHeader.Checked = True Then
                ledgerName6 = cb_discountAmt_AdLeg.SelectedItem.ToString
                LedgerNameType6 = "headerasledgername"
                ColLedger6 = Convert.ToString(cb_discountLedger.SelectedItem)
                HeadrLedger6 = cb_discountAmt_AdLeg.SelectedItem.ToString
                SerJv_Cr1.Add(ColLedger6)
                SerJv_Cr2.Add(HeadrLedger6)
            Else
                ledgerName6 = txt_DiscountLedger.Text
                LedgerNameType6 = "textboxvalue"
            End If
        Catch ex As Exception

        End Try
        'LEDGER NAME - 7.
        Try
            ' In ledgers 7 to 10, Chk_LedgerName1 to 4 select column mode and Chk_LedgerNameAmt1
            ' to 4 select header mode.
            LedgerAmount7 = Cbo_LedgerNameAmt1.SelectedItem.ToString
            If RB_Ledger7_Cr.Checked Then
                ledgerAmountType7 = "cr"
            ElseIf RB_Ledger7_Dr.Checked Then
                ledgerAmountType7 = "dr"
            End If

            ' Worked case for ledger 7: Cbo_LedgerName1 = Party, Cbo_LedgerNameAmt1 = Extra1 and
            ' Chk_LedgerName1 checked set ledgerName7 to Party and append (Party, Extra1) after
            ' any earlier pairs.
            If Chk_LedgerName1.Checked = True Then
                ledgerName7 = Cbo_LedgerName1.SelectedItem.ToString
                LedgerNameType7 = "columnwithledgernames"
                ColLedger7 = Cbo_LedgerName1.SelectedItem.ToString
                HeadrLedger7 = Cbo_LedgerNameAmt1.SelectedItem.ToString
                SerJv_Cr1.Add(ColLedger7)
                SerJv_Cr2.Add(HeadrLedger7)
            ElseIf Chk_LedgerNameAmt1.Checked = True Then
                ledgerName7 = Cbo_LedgerNameAmt1.SelectedItem.ToString
                LedgerNameType7 = "headerasledgername"
                ColLedger7 = Convert.ToString(Cbo_LedgerName1.SelectedItem)
                HeadrLedger7 = Cbo_LedgerNameAmt1.SelectedItem.ToString
                SerJv_Cr1.Add(ColLedger7)
                SerJv_Cr2.Add(HeadrLedger7)
            Else
                ledgerName7 = Txt_LedgerName1.Text
                LedgerNameType7 = "textboxvalue"
            End If
        Catch ex As Exception

        End Try
        'LEDGER NAME - 8.
        Try
            ' Ledger 8 pairs Cbo_LedgerNameAmt2 with Cbo_LedgerName2, using Chk_LedgerName2 for
            ' column mode and Chk_LedgerNameAmt2 for header mode.
            LedgerAmount8 = Cbo_LedgerNameAmt2.SelectedItem.ToString
            If RB_Ledger8_Cr.Checked Then
                ledgerAmountType8 = "cr"
            ElseIf RB_Ledger8_Dr.Checked Then
                ledgerAmountType8 = "dr"
            End If

            If Chk_LedgerName2.Checked = True Then
                ledgerName8 = Cbo_LedgerName2.SelectedItem.ToString
                LedgerNameType8 = "columnwithledgernames"
                ColLedger8 = Cbo_LedgerName2.SelectedItem.ToString
                HeadrLedger8 = Cbo_LedgerNameAmt2.SelectedItem.ToString
                SerJv_Cr1.Add(ColLedger8)
                SerJv_Cr2.Add(HeadrLedger8)
            ElseIf Chk_LedgerNameAmt2.Checked = True Then
                ledgerName8 = Cbo_LedgerNameAmt2.SelectedItem.ToString
                LedgerNameType8 = "headerasledgername"
                ColLedger8 = Convert.ToString(Cbo_LedgerName2.SelectedItem)
                HeadrLedger8 = Cbo_LedgerNameAmt2.SelectedItem.ToString
                SerJv_Cr1.Add(ColLedger8)
                SerJv_Cr2.Add(HeadrLedger8)
            Else
                ledgerName8 = Txt_LedgerName2.Text
                LedgerNameType8 = "textboxvalue"
            End If
        Catch ex As Exception

        End Try
        'LEDGER NAME - 9.
        Try
            ' Ledger 9 pairs Cbo_LedgerNameAmt3 with Cbo_LedgerName3, under the same mode rules as
            ' ledgers 7 and 8.
            LedgerAmount9 = Cbo_LedgerNameAmt3.SelectedItem.ToString
            If RB_Ledger9_Cr.Checked Then
                ledgerAmountType9 = "cr"
            ElseIf RB_Ledger9_Dr.Checked Then
                ledgerAmountType9 = "dr"
            End If

            If Chk_LedgerName3.Checked = True Then
                ledgerName9 = Cbo_LedgerName3.SelectedItem.ToString
                LedgerNameType9 = "columnwithledgernames"
                ColLedger9 = Cbo_LedgerName3.SelectedItem.ToString
                HeadrLedger9 = Cbo_LedgerNameAmt3.SelectedItem.ToString
                SerJv_Cr1.Add(ColLedger9)
                SerJv_Cr2.Add(HeadrLedger9)
            ElseIf Chk_LedgerNameAmt3.Checked = True Then
                ledgerName9 = Cbo_LedgerNameAmt3.SelectedItem.ToString
                LedgerNameType9 = "headerasledgername"
                ColLedger9 = Convert.ToString(Cbo_LedgerName3.SelectedItem)
                HeadrLedger9 = Cbo_LedgerNameAmt3.SelectedItem.ToString
                SerJv_Cr1.Add(ColLedger9)
                SerJv_Cr2.Add(HeadrLedger9)
            Else
                ledgerName9 = Txt_LedgerName3.Text
                LedgerNameType9 = "textboxvalue"
            End If
        Catch ex As Exception

        End Try
        'LEDGER NAME - 10.
        Try
            ' A ledger whose combo is on the placeholder still has its fields written.
            ' LedgerAmount10 then equals the placeholder text, and in text-box mode ledgerName10
            ' takes whatever Txt_LedgerName4 holds, even when it is blank.
            LedgerAmount10 = Cbo_LedgerNameAmt4.SelectedItem.ToString
            If RB_Ledger10_Cr.Checked Then
                ledgerAmountType10 = "cr"
            ElseIf RB_Ledger10_Dr.Checked Then
                ledgerAmountType10 = "dr"
            End If

            If Chk_LedgerName4.Checked = True Then
                ledgerName10 = Cbo_LedgerName4.SelectedItem.ToString
                LedgerNameType10 = "columnwithledgernames"
                ColLedger10 = Cbo_LedgerName4.SelectedItem.ToString
                HeadrLedger10 = Cbo_LedgerNameAmt4.SelectedItem.ToString
                SerJv_Cr1.Add(ColLedger10)
                SerJv_Cr2.Add(HeadrLedger10)
            ElseIf Chk_LedgerNameAmt4.Checked = True Then
                ledgerName10 = Cbo_LedgerNameAmt4.SelectedItem.ToString
                LedgerNameType10 = "headerasledgername"
                ColLedger10 = Convert.ToString(Cbo_LedgerName4.SelectedItem)
                HeadrLedger10 = Cbo_LedgerNameAmt4.SelectedItem.ToString
                SerJv_Cr1.Add(ColLedger10)
                SerJv_Cr2.Add(HeadrLedger10)
            Else
                ' In text-box mode for ledger 10, ColLedger10 and HeadrLedger10 keep earlier
                ' values, as for the other ledgers, and neither list gains an entry.
                ledgerName10 = Txt_LedgerName4.Text
                LedgerNameType10 = "textboxvalue"
            End If
        Catch ex As Exception

        End Try
        ' Close does not leave this method, so the flag below is still set. Every failed check
        ' returns before this point, so btnAddCr becomes True only when all checks pass.
        Me.Close()
        ' This handler only ever sets btnAddCr to True, so a click that fails a check leaves it as
        ' it was. Nothing here sets DialogResult, so on a modal form Close leaves it as Cancel,
        ' and btnAddCr is the only signal this handler gives that OK succeeded.
        btnAddCr = True
    End Sub

End Class
