' Builds a filter condition from up to eleven rows of field, operator and value combo boxes when
' OK is clicked, and passes it on through GlobalVariable1.gSoAPAnalyticalFilter. Rows are read in
' order from 1 to 11. A suffix in the chosen field text decides whether the value is checked as a
' number or a date, or taken as text. The helpers ReplaceChars, NumericFilterVal, StringFilterVal,
' DateFilterFieldName and getRadioVal turn each row into one clause followed by that row's radio
' text. The first value that fails its check shows a message, clears and focuses that box, and
' leaves without storing anything or closing the form. Otherwise the trailing joiner letters are
' trimmed, the text is stored, and the form closes.
Imports System.Data.OleDb
Imports WINCER_GRD.Base
Imports Microsoft.Office.Interop
Imports T_CAAT.GlobalModule
Imports Microsoft.Office.Interop.Excel
Imports System.Data.SqlClient
Imports itextsharp.text.pdf
Imports itextsharp.text
Imports System.IO.File
Imports WINCER_GRD

Partial Public Class FrmAnaliticalFilter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each row whose filter box has text adds one clause, then getRadioVal for that row's index,
    ''' then a space. All clauses go into one string. The method keeps the form open whenever a
    ''' value fails its check; only a fully valid set of rows reaches the store and Close at the
    ''' end.
    ''' </summary>
    Private Sub buttonOK_Click(sender As Object, e As EventArgs) Handles buttonOK.Click

        ' Starts as vbNullString, which is Nothing, so the test after the loop can tell "no row
        ' added anything" apart from any built text. The + concatenations below treat Nothing as
        ' empty, so the first append produces an ordinary string.
        Dim SQLStr As String = vbNullString

        ' For each i the Select Case runs exactly one row's block, so clauses appear in row order
        ' 1 to 11. All eleven rows are read whatever pAnalyticalFilterLvl is. A row counts only
        ' when its filter box holds text.
        For i = 1 To 11
            Select Case i
                Case 1
                    ' A row with no operator chosen is skipped entirely, even if a field or value
                    ' was entered. It adds neither a clause nor radio text.
                    If CboFilter1.Text <> vbNullString Then
                        ' The field's type comes from a suffix in its display text, tested in the
                        ' order " (N)", " (C)", " (D)", " (S)". The first suffix found picks the
                        ' branch. A field text with none of them adds nothing for this row, even
                        ' though an operator was chosen.
                        If CboField1.Text.Contains(" (N)") Then
                            ' IsNumeric and CDbl read the value in the current culture, while
                            ' ToString with InvariantCulture writes it with a dot. For example,
                            ' under a culture that uses a comma as its decimal separator, "12,5"
                            ' passes the check, becomes 12.5, and is written as "12.5".
                            If IsNumeric(CboValue1.Text) Then
                                ' The ReplaceChars result is wrapped in brackets.
                                ' NumericFilterVal's result for the operator text goes between the
                                ' bracketed field and the number, and the row's radio text follows
                                ' after a space.
                                SQLStr = SQLStr + "[" + ReplaceChars(CboField1.Text) + "] " + NumericFilterVal(CboFilter1.Text) + " " + CDbl(CboValue1.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) + " " + getRadioVal(1) + " "
                            ElseIf CboValue1.Text = vbNullString Or CboValue1.Text Is vbNullString Or Len(CboValue1.Text) = 0 Then
                                ' An empty value box is not rejected for a numeric field. Instead
                                ' the field, the empty value and the operator text go to
                                ' StringFilterVal, and its result becomes the clause. All three
                                ' tests on the ElseIf above catch an empty box.
                                SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField1.Text), CboValue1.Text, CboFilter1.Text) + " " + getRadioVal(1) + " "
                            Else
                                ' Any non-empty value that IsNumeric rejects, such as "12a", stops
                                ' the whole click here.
                                MessageBox.Show("Please enter numeric values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                ' Clearing the box and focusing it lets the user retype at once.
                                ' Because Exit Sub follows, clauses already built for earlier rows
                                ' are dropped with the local SQLStr, and the global filter keeps
                                ' whatever value it had before.
                                CboValue1.Text = vbNullString
                                CboValue1.Focus()
                                Exit Sub
                            End If

                        ElseIf CboField1.Text.Contains(" (C)") Then
                            ' Fields marked (C) must hold a number. An empty box is not sent to
                            ' StringFilterVal here. IsNumeric of an empty string is False, so an
                            ' empty box ends in the message below.
                            If IsNumeric(CboValue1.Text) Then
                                ' The ReplaceChars result is added here without brackets, then the
                                ' operator text from NumericFilterVal and the invariant-culture
                                ' number. For example, "1,000" under a culture that groups
                                ' thousands with commas is written as 1000.
                                SQLStr = SQLStr + ReplaceChars(CboField1.Text) + " " + NumericFilterVal(CboFilter1.Text) + " " + CDbl(CboValue1.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) + " " + getRadioVal(1) + " "
                            Else
                                MessageBox.Show("Please enter numeric values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                CboValue1.Text = vbNullString
                                CboValue1.Focus()
                                Exit Sub
                            End If


                        ElseIf CboField1.Text.Contains(" (D)") Then
                            ' Each test uses Contains, so any operator text that includes
                            ' "equals", "less than" or "greater than" takes this branch; the
                            ' longer phrases are already covered by those three. Operator texts
                            ' that contain none of them go to the Else branch, which needs no
                            ' typed date.
                            If CboFilter1.Text.Contains("equals") Or CboFilter1.Text.Contains("does not equals") Or
                               CboFilter1.Text.Contains("less than") Or CboFilter1.Text.Contains("less than or equals") Or
                               CboFilter1.Text.Contains("greater than") Or CboFilter1.Text.Contains("greater than or equals") Then
                                ' IsDate and CDate parse with the current culture, so the same
                                ' typed text can map to a different day under another culture
                                ' setting.
                                If IsDate(CboValue1.Text) Then
                                    ' DateFilterFieldName receives the field name, the operator
                                    ' text and the parsed DateTime, and returns the whole clause
                                    ' for this row.
                                    SQLStr = SQLStr + DateFilterFieldName(ReplaceChars(CboField1.Text), CboFilter1.Text, CDate(CboValue1.Text)) + " " + getRadioVal(1) + " "
                                ElseIf CboValue1.Text = vbNullString Or CboValue1.Text Is vbNullString Or Len(CboValue1.Text) = 0 Then
                                    ' An empty date value is routed through StringFilterVal rather
                                    ' than rejected, the same as for numeric fields.
                                    SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField1.Text), CboValue1.Text, CboFilter1.Text) + " " + getRadioVal(1) + " "
                                Else
                                    ' A non-empty value that IsDate rejects stops the click here
                                    ' without storing a filter.
                                    MessageBox.Show("Please enter date values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    CboValue1.Text = vbNullString
                                    CboValue1.Focus()
                                    Exit Sub
                                End If
                            Else
                                ' For operators outside the comparison set, this branch relies on
                                ' the value box being hidden. In that case Today is passed so that
                                ' DateFilterFieldName still gets a DateTime. If the box is
                                ' visible, the user gets the date message instead, even when its
                                ' text is a valid date.
                                If CboValue1.Visible = False Then
                                    SQLStr = SQLStr + DateFilterFieldName(ReplaceChars(CboField1.Text), CboFilter1.Text, Today) + " " + getRadioVal(1) + " "
                                Else
                                    MessageBox.Show("Please enter date values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    CboValue1.Text = vbNullString
                                    CboValue1.Focus()
                                    Exit Sub
                                End If
                            End If

                        ElseIf CboField1.Text.Contains(" (S)") Then
                            ' Text fields get no check. Any value, including an empty one, goes to
                            ' StringFilterVal with the field and operator text.
                            SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField1.Text), CboValue1.Text, CboFilter1.Text) + " " + getRadioVal(1) + " "
                        End If
                    End If

                ' Row 2 follows the same rules as row 1, using CboField2, CboFilter2, CboValue2
                ' and getRadioVal(2). Its clause lands after row 1's clause and radio text.
                Case 2
                    If CboFilter2.Text <> vbNullString Then
                        If CboField2.Text.Contains(" (N)") Then
                            If IsNumeric(CboValue2.Text) Then
                                ' For example, a value of "-3.5" passes IsNumeric, and CDbl gives
                                ' -3.5, which is written back unchanged.
                                SQLStr = SQLStr + "[" + ReplaceChars(CboField2.Text) + "] " + NumericFilterVal(CboFilter2.Text) + " " + CDbl(CboValue2.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) + " " + getRadioVal(2) + " "
                            ElseIf CboValue2.Text = vbNullString Or CboValue2.Text Is vbNullString Or Len(CboValue2.Text) = 0 Then
                                ' An empty box in a numeric row becomes a StringFilterVal clause
                                ' here too, so an (N) field with an operator but no value still
                                ' adds a clause.
                                SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField2.Text), CboValue2.Text, CboFilter2.Text) + " " + getRadioVal(2) + " "
                            Else
                                MessageBox.Show("Please enter numeric values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                CboValue2.Text = vbNullString
                                CboValue2.Focus()
                                Exit Sub
                            End If

                        ElseIf CboField2.Text.Contains(" (C)") Then
                            If IsNumeric(CboValue2.Text) Then
                                ' In the (C) branch, "0.50" becomes 0.5 and is written as "0.5",
                                ' because the Double drops the trailing zero.
                                SQLStr = SQLStr + ReplaceChars(CboField2.Text) + " " + NumericFilterVal(CboFilter2.Text) + " " + CDbl(CboValue2.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) + " " + getRadioVal(2) + " "
                            Else
                                MessageBox.Show("Please enter numeric values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                CboValue2.Text = vbNullString
                                CboValue2.Focus()
                                Exit Sub
                            End If

                        ElseIf CboField2.Text.Contains(" (D)") Then
                            ' This branch is chosen by the same Contains tests as row 1, now on
                            ' CboFilter2.
                            If CboFilter2.Text.Contains("equals") Or CboFilter2.Text.Contains("does not equals") Or
                               CboFilter2.Text.Contains("less than") Or CboFilter2.Text.Contains("less than or equals") Or
                               CboFilter2.Text.Contains("greater than") Or CboFilter2.Text.Contains("greater than or equals") Then
                                If IsDate(CboValue2.Text) Then
                                    SQLStr = SQLStr + DateFilterFieldName(ReplaceChars(CboField2.Text), CboFilter2.Text, CDate(CboValue2.Text)) + " " + getRadioVal(2) + " "
                                ElseIf CboValue2.Text = vbNullString Or CboValue2.Text Is vbNullString Or Len(CboValue2.Text) = 0 Then
                                    SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField2.Text), CboValue2.Text, CboFilter2.Text) + " " + getRadioVal(2) + " "
                                Else
                                    MessageBox.Show("Please enter date values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    CboValue2.Text = vbNullString
                                    CboValue2.Focus()
                                    Exit Sub
                                End If
                            Else
                                ' A row 2 date operator without a typed value needs CboValue2
                                ' hidden. Today is then supplied as the date.
                                If CboValue2.Visible = False Then
                                    SQLStr = SQLStr + DateFilterFieldName(ReplaceChars(CboField2.Text), CboFilter2.Text, Today) + " " + getRadioVal(2) + " "
                                Else
                                    MessageBox.Show("Please enter date values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    CboValue2.Text = vbNullString
                                    CboValue2.Focus()
                                    Exit Sub
                                End If
                            End If

                        ElseIf CboField2.Text.Contains(" (S)") Then
                            ' As in row 1, a text field in row 2 passes its value unchecked to
                            ' StringFilterVal.
                            SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField2.Text), CboValue2.Text, CboFilter2.Text) + " " + getRadioVal(2) + " "
                        End If
                    End If

                ' Row 3 uses CboField3, CboFilter3, CboValue3 and getRadioVal(3), with the same
                ' branches and checks.
                Case 3
                    If CboFilter3.Text <> vbNullString Then
                        If CboField3.Text.Contains(" (N)") Then
                            If IsNumeric(CboValue3.Text) Then
                                ' For example, "0.10" is written as "0.1" after the round trip
                                ' through Double.
                                SQLStr = SQLStr + "[" + ReplaceChars(CboField3.Text) + "] " + NumericFilterVal(CboFilter3.Text) + " " + CDbl(CboValue3.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) + " " + getRadioVal(3) + " "
                            ElseIf CboValue3.Text = vbNullString Or CboValue3.Text Is vbNullString Or Len(CboValue3.Text) = 0 Then
                                SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField3.Text), CboValue3.Text, CboFilter3.Text) + " " + getRadioVal(3) + " "
                            Else
                                ' Leaving from row 3 discards the clauses already built from rows
                                ' 1 and 2.
                                MessageBox.Show("Please enter numeric values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                CboValue3.Text = vbNullString
                                CboValue3.Focus()
                                Exit Sub
                            End If

                        ElseIf CboField3.Text.Contains(" (C)") Then
                            If IsNumeric(CboValue3.Text) Then
                                ' The (C) clause for row 3 has the same shape: field text from
                                ' ReplaceChars, a space, the operator text, a space, the number, a
                                ' space, the radio text, a space.
                                SQLStr = SQLStr + ReplaceChars(CboField3.Text) + " " + NumericFilterVal(CboFilter3.Text) + " " + CDbl(CboValue3.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) + " " + getRadioVal(3) + " "
                            Else
                                MessageBox.Show("Please enter numeric values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                CboValue3.Text = vbNullString
                                CboValue3.Focus()
                                Exit Sub
                            End If

                        ElseIf CboField3.Text.Contains(" (D)") Then
                            If CboFilter3.Text.Contains("equals") Or CboFilter3.Text.Contains("does not equals") Or
                               CboFilter3.Text.Contains("less than") Or CboFilter3.Text.Contains("less than or equals") Or
                               CboFilter3.Text.Contains("greater than") Or CboFilter3.Text.Contains("greater than or equals") Then
                                If IsDate(CboValue3.Text) Then
                                    ' For a comparison operator, CboValue3 must hold a date that
                                    ' IsDate accepts, or be empty.
                                    SQLStr = SQLStr + DateFilterFieldName(ReplaceChars(CboField3.Text), CboFilter3.Text, CDate(CboValue3.Text)) + " " + getRadioVal(3) + " "
                                ElseIf CboValue3.Text = vbNullString Or CboValue3.Text Is vbNullString Or Len(CboValue3.Text) = 0 Then
                                    SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField3.Text), CboValue3.Text, CboFilter3.Text) + " " + getRadioVal(3) + " "
                                Else
                                    MessageBox.Show("Please enter date values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    CboValue3.Text = vbNullString
                                    CboValue3.Focus()
                                    Exit Sub
                                End If
                            Else
                                If CboValue3.Visible = False Then
                                    ' When CboValue3 is hidden, whatever text it still holds is
                                    ' ignored, and Today is used instead.
                                    SQLStr = SQLStr + DateFilterFieldName(ReplaceChars(CboField3.Text), CboFilter3.Text, Today) + " " + getRadioVal(3) + " "
                                Else
                                    MessageBox.Show("Please enter date values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    CboValue3.Text = vbNullString
                                    CboValue3.Focus()
                                    Exit Sub
                                End If
                            End If

                        ElseIf CboField3.Text.Contains(" (S)") Then
                            ' Row 3's text branch takes CboValue3.Text exactly as typed.
                            SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField3.Text), CboValue3.Text, CboFilter3.Text) + " " + getRadioVal(3) + " "
                        End If
                    End If

                ' Row 4 applies the same rules to CboField4, CboFilter4, CboValue4 and
                ' getRadioVal(4).
                Case 4
                    If CboFilter4.Text <> vbNullString Then
                        If CboField4.Text.Contains(" (N)") Then
                            If IsNumeric(CboValue4.Text) Then
                                ' For example, "-7" is written as "-7". CDbl would throw on a
                                ' value outside the Double range, but IsNumeric already screens
                                ' the text first.
                                SQLStr = SQLStr + "[" + ReplaceChars(CboField4.Text) + "] " + NumericFilterVal(CboFilter4.Text) + " " + CDbl(CboValue4.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) + " " + getRadioVal(4) + " "
                            ElseIf CboValue4.Text = vbNullString Or CboValue4.Text Is vbNullString Or Len(CboValue4.Text) = 0 Then
                                SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField4.Text), CboValue4.Text, CboFilter4.Text) + " " + getRadioVal(4) + " "
                            Else
                                MessageBox.Show("Please enter numeric values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                CboValue4.Text = vbNullString
                                CboValue4.Focus()
                                Exit Sub
                            End If

                        ElseIf CboField4.Text.Contains(" (C)") Then
                            If IsNumeric(CboValue4.Text) Then
                                ' Row 4's (C) value must be numeric. An empty box shows the
                                ' numeric message, just as a non-numeric one does.
                                SQLStr = SQLStr + ReplaceChars(CboField4.Text) + " " + NumericFilterVal(CboFilter4.Text) + " " + CDbl(CboValue4.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) + " " + getRadioVal(4) + " "
                            Else
                                MessageBox.Show("Please enter numeric values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                CboValue4.Text = vbNullString
                                CboValue4.Focus()
                                Exit Sub
                            End If

                        ElseIf CboField4.Text.Contains(" (D)") Then
                            If CboFilter4.Text.Contains("equals") Or CboFilter4.Text.Contains("does not equals") Or
                                CboFilter4.Text.Contains("less than") Or CboFilter4.Text.Contains("less than or equals") Or
                                CboFilter4.Text.Contains("greater than") Or CboFilter4.Text.Contains("greater than or equals") Then
                                If IsDate(CboValue4.Text) Then
                                    ' The DateTime from CDate carries no culture. How it is
                                    ' written into the clause is up to DateFilterFieldName.
                                    SQLStr = SQLStr + DateFilterFieldName(ReplaceChars(CboField4.Text), CboFilter4.Text, CDate(CboValue4.Text)) + " " + getRadioVal(4) + " "
                                ElseIf CboValue4.Text = vbNullString Or CboValue4.Text Is vbNullString Or Len(CboValue4.Text) = 0 Then
                                    SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField4.Text), CboValue4.Text, CboFilter4.Text) + " " + getRadioVal(4) + " "
                                Else
                                    MessageBox.Show("Please enter date values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    CboValue4.Text = vbNullString
                                    CboValue4.Focus()
                                    Exit Sub
                                End If
                            Else
                                If CboValue4.Visible = False Then
                                    ' Today is evaluated at the moment OK is clicked, so the date
                                    ' sent in is the current day when the row is processed.
                                    SQLStr = SQLStr + DateFilterFieldName(ReplaceChars(CboField4.Text), CboFilter4.Text, Today) + " " + getRadioVal(4) + " "
                                Else
                                    MessageBox.Show("Please enter date values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    CboValue4.Text = vbNullString
                                    CboValue4.Focus()
                                    Exit Sub
                                End If
                            End If

                        ElseIf CboField4.Text.Contains(" (S)") Then
                            ' Row 4 text values are not checked.
                            SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField4.Text), CboValue4.Text, CboFilter4.Text) + " " + getRadioVal(4) + " "
                        End If
                    End If

                ' Row 5 repeats the pattern with CboField5, CboFilter5, CboValue5 and
                ' getRadioVal(5).
                Case 5
                    If CboFilter5.Text <> vbNullString Then
                        If CboField5.Text.Contains(" (N)") Then
                            If IsNumeric(CboValue5.Text) Then
                                ' For example, "2.50" becomes 2.5 and is written as "2.5".
                                SQLStr = SQLStr + "[" + ReplaceChars(CboField5.Text) + " ]" + NumericFilterVal(CboFilter5.Text) + " " + CDbl(CboValue5.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) + " " + getRadioVal(5) + " "
                            ElseIf CboValue5.Text = vbNullString Or CboValue5.Text Is vbNullString Or Len(CboValue5.Text) = 0 Then
                                SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField5.Text), CboValue5.Text, CboFilter5.Text) + " " + getRadioVal(5) + " "
                            Else
                                MessageBox.Show("Please enter numeric values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                CboValue5.Text = vbNullString
                                CboValue5.Focus()
                                Exit Sub
                            End If

                        ElseIf CboField5.Text.Contains(" (C)") Then
                            If IsNumeric(CboValue5.Text) Then
                                ' The (C) branch for row 5 turns "100" into the number 100 and
                                ' writes it as "100".
                                SQLStr = SQLStr + ReplaceChars(CboField5.Text) + " " + NumericFilterVal(CboFilter5.Text) + " " + CDbl(CboValue5.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) + " " + getRadioVal(5) + " "
                            Else
                                MessageBox.Show("Please enter numeric values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                CboValue5.Text = vbNullString
                                CboValue5.Focus()
                                Exit Sub
                            End If

                        ElseIf CboField5.Text.Contains(" (D)") Then
                            If CboFilter5.Text.Contains("equals") Or CboFilter5.Text.Contains("does not equals") Or
                               CboFilter5.Text.Contains("less than") Or CboFilter5.Text.Contains("less than or equals") Or
                               CboFilter5.Text.Contains("greater than") Or CboFilter5.Text.Contains("greater than or equals") Then
                                If IsDate(CboValue5.Text) Then
                                    ' A row 5 comparison with a valid date goes straight to
                                    ' DateFilterFieldName with the parsed value.
                                    SQLStr = SQLStr + DateFilterFieldName(ReplaceChars(CboField5.Text), CboFilter5.Text, CDate(CboValue5.Text)) + " " + getRadioVal(5) + " "
                                ElseIf CboValue5.Text = vbNullString Or CboValue5.Text Is vbNullString Or Len(CboValue5.Text) = 0 Then
                                    SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField5.Text), CboValue5.Text, CboFilter5.Text) + " " + getRadioVal(5) + " "
                                Else
                                    MessageBox.Show("Please enter date values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    CboValue5.Text = vbNullString
                                    CboValue5.Focus()
                                    Exit Sub
                                End If
                            Else
                                If CboValue5.Visible = False Then
                                    ' A row 5 operator outside the comparison set gets Today only
                                    ' when CboValue5 is hidden.
                                    SQLStr = SQLStr + DateFilterFieldName(ReplaceChars(CboField5.Text), CboFilter5.Text, Today) + " " + getRadioVal(5) + " "
                                Else
                                    MessageBox.Show("Please enter date values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    CboValue5.Text = vbNullString
                                    CboValue5.Focus()
                                    Exit Sub
                                End If
                            End If

                        ElseIf CboField5.Text.Contains(" (S)") Then
                            ' Row 5 text values go to StringFilterVal unchecked.
                            SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField5.Text), CboValue5.Text, CboFilter5.Text) + " " + getRadioVal(5) + " "
                        End If
                    End If

                ' Row 6 uses CboField6, CboFilter6, CboValue6 and getRadioVal(6).
                Case 6
                    If CboFilter6.Text <> vbNullString Then
                        If CboField6.Text.Contains(" (N)") Then
                            If IsNumeric(CboValue6.Text) Then
                                ' For example, "100" is written as "100" between the operator text
                                ' and the radio text.
                                SQLStr = SQLStr + "[" + ReplaceChars(CboField6.Text) + "] " + NumericFilterVal(CboFilter6.Text) + " " + CDbl(CboValue6.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) + " " + getRadioVal(6) + " "
                            ElseIf CboValue6.Text = vbNullString Or CboValue6.Text Is vbNullString Or Len(CboValue6.Text) = 0 Then
                                SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField6.Text), CboValue6.Text, CboFilter6.Text) + " " + getRadioVal(6) + " "
                            Else
                                MessageBox.Show("Please enter numeric values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                CboValue6.Text = vbNullString
                                CboValue6.Focus()
                                Exit Sub
                            End If

                        ElseIf CboField6.Text.Contains(" (C)") Then
                            If IsNumeric(CboValue6.Text) Then
                                ' An invalid (C) value in row 6 shows the numeric message and
                                ' stops the click.
                                SQLStr = SQLStr + ReplaceChars(CboField6.Text) + " " + NumericFilterVal(CboFilter6.Text) + " " + CDbl(CboValue6.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) + " " + getRadioVal(6) + " "
                            Else
                                MessageBox.Show("Please enter numeric values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                CboValue6.Text = vbNullString
                                CboValue6.Focus()
                                Exit Sub
                            End If

                        ElseIf CboField6.Text.Contains(" (D)") Then
                            If CboFilter6.Text.Contains("equals") Or CboFilter6.Text.Contains("does not equals") Or
                               CboFilter6.Text.Contains("less than") Or CboFilter6.Text.Contains("less than or equals") Or
                               CboFilter6.Text.Contains("greater than") Or CboFilter6.Text.Contains("greater than or equals") Then
                                If IsDate(CboValue6.Text) Then
                                    ' A date that passes IsDate here is parsed once more by CDate
                                    ' with the same culture, so the check and the conversion
                                    ' agree.
                                    SQLStr = SQLStr + DateFilterFieldName(ReplaceChars(CboField6.Text), CboFilter6.Text, CDate(CboValue6.Text)) + " " + getRadioVal(6) + " "
                                ElseIf CboValue6.Text = vbNullString Or CboValue6.Text Is vbNullString Or Len(CboValue6.Text) = 0 Then
                                    SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField6.Text), CboValue6.Text, CboFilter6.Text) + " " + getRadioVal(6) + " "
                                Else
                                    MessageBox.Show("Please enter date values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    CboValue6.Text = vbNullString
                                    CboValue6.Focus()
                                    Exit Sub
                                End If
                            Else
                                If CboValue6.Visible = False Then
                                    ' Today is used as the date for row 6 when CboValue6 is
                                    ' hidden.
                                    SQLStr = SQLStr + DateFilterFieldName(ReplaceChars(CboField6.Text), CboFilter6.Text, Today) + " " + getRadioVal(6) + " "
                                Else
                                    MessageBox.Show("Please enter date values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    CboValue6.Text = vbNullString
                                    CboValue6.Focus()
                                    Exit Sub
                                End If
                            End If

                        ElseIf CboField6.Text.Contains(" (S)") Then
                            ' Row 6 text values are taken as typed.
                            SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField6.Text), CboValue6.Text, CboFilter6.Text) + " " + getRadioVal(6) + " "
                        End If
                    End If

                ' Row 7 uses CboField7, CboFilter7, CboValue7 and getRadioVal(7).
                Case 7
                    If CboFilter7.Text <> vbNullString Then
                        If CboField7.Text.Contains(" (N)") Then
                            If IsNumeric(CboValue7.Text) Then
                                ' For example, "1.0" becomes the Double 1 and is written as "1".
                                SQLStr = SQLStr + "[" + ReplaceChars(CboField7.Text) + " ] " + NumericFilterVal(CboFilter7.Text) + " " + CDbl(CboValue7.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) + " " + getRadioVal(7) + " "
                            ElseIf CboValue7.Text = vbNullString Or CboValue7.Text Is vbNullString Or Len(CboValue7.Text) = 0 Then
                                SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField7.Text), CboValue7.Text, CboFilter7.Text) + " " + getRadioVal(7) + " "
                            Else
                                MessageBox.Show("Please enter numeric values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                CboValue7.Text = vbNullString
                                CboValue7.Focus()
                                Exit Sub
                            End If

                        ElseIf CboField7.Text.Contains(" (C)") Then
                            If IsNumeric(CboValue7.Text) Then
                                ' Row 7's (C) branch writes "0.25" as "0.25".
                                SQLStr = SQLStr + ReplaceChars(CboField7.Text) + " " + NumericFilterVal(CboFilter7.Text) + " " + CDbl(CboValue7.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) + " " + getRadioVal(7) + " "
                            Else
                                MessageBox.Show("Please enter numeric values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                CboValue7.Text = vbNullString
                                CboValue7.Focus()
                                Exit Sub
                            End If

                        ElseIf CboField7.Text.Contains(" (D)") Then
                            If CboFilter7.Text.Contains("equals") Or CboFilter7.Text.Contains("does not equals") Or
                               CboFilter7.Text.Contains("less than") Or CboFilter7.Text.Contains("less than or equals") Or
                               CboFilter7.Text.Contains("greater than") Or CboFilter7.Text.Contains("greater than or equals") Then
                                If IsDate(CboValue7.Text) Then
                                    ' Row 7 comparisons need a value that IsDate accepts, or an
                                    ' empty box.
                                    SQLStr = SQLStr + DateFilterFieldName(ReplaceChars(CboField7.Text), CboFilter7.Text, CDate(CboValue7.Text)) + " " + getRadioVal(7) + " "
                                ElseIf CboValue7.Text = vbNullString Or CboValue7.Text Is vbNullString Or Len(CboValue7.Text) = 0 Then
                                    SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField7.Text), CboValue7.Text, CboFilter7.Text) + " " + getRadioVal(7) + " "
                                Else
                                    MessageBox.Show("Please enter date values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    CboValue7.Text = vbNullString
                                    CboValue7.Focus()
                                    Exit Sub
                                End If
                            Else
                                If CboValue7.Visible = False Then
                                    ' When CboValue7 is hidden, Today stands in for the date in
                                    ' row 7.
                                    SQLStr = SQLStr + DateFilterFieldName(ReplaceChars(CboField7.Text), CboFilter7.Text, Today) + " " + getRadioVal(7) + " "
                                Else
                                    MessageBox.Show("Please enter date values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    CboValue7.Text = vbNullString
                                    CboValue7.Focus()
                                    Exit Sub
                                End If
                            End If

                        ElseIf CboField7.Text.Contains(" (S)") Then
                            ' Row 7 text values go to StringFilterVal without any check.
                            SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField7.Text), CboValue7.Text, CboFilter7.Text) + " " + getRadioVal(7) + " "
                        End If
                    End If

                ' Row 8 uses CboField8, CboFilter8, CboValue8 and getRadioVal(8).
                Case 8
                    If CboFilter8.Text <> vbNullString Then
                        If CboField8.Text.Contains(" (N)") Then
                            If IsNumeric(CboValue8.Text) Then
                                ' For example, "0.333" stays "0.333" after the round trip through
                                ' Double.
                                SQLStr = SQLStr + "[" + ReplaceChars(CboField8.Text) + " ] " + NumericFilterVal(CboFilter8.Text) + " " + CDbl(CboValue8.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) + " " + getRadioVal(8) + " "
                            ElseIf CboValue8.Text = vbNullString Or CboValue8.Text Is vbNullString Or Len(CboValue8.Text) = 0 Then
                                SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField8.Text), CboValue8.Text, CboFilter8.Text) + " " + getRadioVal(8) + " "
                            Else
                                MessageBox.Show("Please enter numeric values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                CboValue8.Text = vbNullString
                                CboValue8.Focus()
                                Exit Sub
                            End If

                        ElseIf CboField8.Text.Contains(" (C)") Then
                            If IsNumeric(CboValue8.Text) Then
                                ' In row 8's (C) branch, "-0" becomes the Double negative zero,
                                ' which the invariant ToString writes as "-0".
                                SQLStr = SQLStr + ReplaceChars(CboField8.Text) + " " + NumericFilterVal(CboFilter8.Text) + " " + CDbl(CboValue8.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) + " " + getRadioVal(8) + " "
                            Else
                                MessageBox.Show("Please enter numeric values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                CboValue8.Text = vbNullString
                                CboValue8.Focus()
                                Exit Sub
                            End If

                        ElseIf CboField8.Text.Contains(" (D)") Then
                            If CboFilter8.Text.Contains("equals") Or CboFilter8.Text.Contains("does not equals") Or
                                CboFilter8.Text.Contains("less than") Or CboFilter8.Text.Contains("less than or equals") Or
                                CboFilter8.Text.Contains("greater than") Or CboFilter8.Text.Contains("greater than or equals") Then
                                If IsDate(CboValue8.Text) Then
                                    ' Row 8 date comparisons pass the parsed DateTime to
                                    ' DateFilterFieldName.
                                    SQLStr = SQLStr + DateFilterFieldName(ReplaceChars(CboField8.Text), CboFilter8.Text, CDate(CboValue8.Text)) + " " + getRadioVal(8) + " "
                                ElseIf CboValue8.Text = vbNullString Or CboValue8.Text Is vbNullString Or Len(CboValue8.Text) = 0 Then
                                    SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField8.Text), CboValue8.Text, CboFilter8.Text) + " " + getRadioVal(8) + " "
                                Else
                                    MessageBox.Show("Please enter date values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    CboValue8.Text = vbNullString
                                    CboValue8.Focus()
                                    Exit Sub
                                End If
                            Else
                                If CboValue8.Visible = False Then
                                    ' Today is used for row 8 when its value box is hidden.
                                    SQLStr = SQLStr + DateFilterFieldName(ReplaceChars(CboField8.Text), CboFilter8.Text, Today) + " " + getRadioVal(8) + " "
                                Else
                                    MessageBox.Show("Please enter date values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    CboValue8.Text = vbNullString
                                    CboValue8.Focus()
                                    Exit Sub
                                End If
                            End If

                        ElseIf CboField8.Text.Contains(" (S)") Then
                            ' Row 8 text values are not checked.
                            SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField8.Text), CboValue8.Text, CboFilter8.Text) + " " + getRadioVal(8) + " "
                        End If
                    End If

                ' Row 9 uses CboField9, CboFilter9, CboValue9 and getRadioVal(9).
                Case 9
                    If CboFilter9.Text <> vbNullString Then
                        If CboField9.Text.Contains(" (N)") Then
                            If IsNumeric(CboValue9.Text) Then
                                ' For example, "250" is written as "250".
                                SQLStr = SQLStr + "[" + ReplaceChars(CboField9.Text) + "] " + NumericFilterVal(CboFilter9.Text) + " " + CDbl(CboValue9.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) + " " + getRadioVal(9) + " "
                            ElseIf CboValue9.Text = vbNullString Or CboValue9.Text Is vbNullString Or Len(CboValue9.Text) = 0 Then
                                SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField9.Text), CboValue9.Text, CboFilter9.Text) + " " + getRadioVal(9) + " "
                            Else
                                MessageBox.Show("Please enter numeric values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                CboValue9.Text = vbNullString
                                CboValue9.Focus()
                                Exit Sub
                            End If

                        ElseIf CboField9.Text.Contains(" (C)") Then
                            If IsNumeric(CboValue9.Text) Then
                                ' Row 9's (C) branch needs a numeric value, such as "12".
                                SQLStr = SQLStr + ReplaceChars(CboField9.Text) + " " + NumericFilterVal(CboFilter9.Text) + " " + CDbl(CboValue9.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) + " " + getRadioVal(9) + " "
                            Else
                                MessageBox.Show("Please enter numeric values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                CboValue9.Text = vbNullString
                                CboValue9.Focus()
                                Exit Sub
                            End If

                        ElseIf CboField9.Text.Contains(" (D)") Then
                            If CboFilter9.Text.Contains("equals") Or CboFilter9.Text.Contains("does not equals") Or
                                CboFilter9.Text.Contains("less than") Or CboFilter9.Text.Contains("less than or equals") Or
                                CboFilter9.Text.Contains("greater than") Or CboFilter9.Text.Contains("greater than or equals") Then
                                If IsDate(CboValue9.Text) Then
                                    ' Row 9 comparisons turn a valid date into a clause through
                                    ' DateFilterFieldName.
                                    SQLStr = SQLStr + DateFilterFieldName(ReplaceChars(CboField9.Text), CboFilter9.Text, CDate(CboValue9.Text)) + " " + getRadioVal(9) + " "
                                ElseIf CboValue9.Text = vbNullString Or CboValue9.Text Is vbNullString Or Len(CboValue9.Text) = 0 Then
                                    SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField9.Text), CboValue9.Text, CboFilter9.Text) + " " + getRadioVal(9) + " "
                                Else
                                    MessageBox.Show("Please enter date values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    CboValue9.Text = vbNullString
                                    CboValue9.Focus()
                                    Exit Sub
                                End If
                            Else
                                If CboValue9.Visible = False Then
                                    ' When CboValue9 is hidden, Today fills the date argument for
                                    ' row 9.
                                    SQLStr = SQLStr + DateFilterFieldName(ReplaceChars(CboField9.Text), CboFilter9.Text, Today) + " " + getRadioVal(9) + " "
                                Else
                                    MessageBox.Show("Please enter date values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    CboValue9.Text = vbNullString
                                    CboValue9.Focus()
                                    Exit Sub
                                End If
                            End If

                        ElseIf CboField9.Text.Contains(" (S)") Then
                            ' Row 9 text values are taken as typed.
                            SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField9.Text), CboValue9.Text, CboFilter9.Text) + " " + getRadioVal(9) + " "
                        End If
                    End If

                ' Row 10 uses CboField10, CboFilter10, CboValue10 and getRadioVal(10).
                Case 10
                    If CboFilter10.Text <> vbNullString Then
                        If CboField10.Text.Contains(" (N)") Then
                            If IsNumeric(CboValue10.Text) Then
                                ' For example, "3.75" is written as "3.75".
                                SQLStr = SQLStr + "[" + ReplaceChars(CboField10.Text) + "] " + NumericFilterVal(CboFilter10.Text) + " " + CDbl(CboValue10.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) + " " + getRadioVal(10) + " "
                            ElseIf CboValue10.Text = vbNullString Or CboValue10.Text Is vbNullString Or Len(CboValue10.Text) = 0 Then
                                SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField10.Text), CboValue10.Text, CboFilter10.Text) + " " + getRadioVal(10) + " "
                            Else
                                MessageBox.Show("Please enter numeric values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                CboValue10.Text = vbNullString
                                CboValue10.Focus()
                                Exit Sub
                            End If

                        ElseIf CboField10.Text.Contains(" (C)") Then
                            If IsNumeric(CboValue10.Text) Then
                                ' Row 10's (C) branch writes "8" as "8".
                                SQLStr = SQLStr + ReplaceChars(CboField10.Text) + " " + NumericFilterVal(CboFilter10.Text) + " " + CDbl(CboValue10.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) + " " + getRadioVal(10) + " "
                            Else
                                MessageBox.Show("Please enter numeric values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                CboValue10.Text = vbNullString
                                CboValue10.Focus()
                                Exit Sub
                            End If

                        ElseIf CboField10.Text.Contains(" (D)") Then
                            If CboFilter10.Text.Contains("equals") Or CboFilter10.Text.Contains("does not equals") Or
                               CboFilter10.Text.Contains("less than") Or CboFilter10.Text.Contains("less than or equals") Or
                               CboFilter10.Text.Contains("greater than") Or CboFilter10.Text.Contains("greater than or equals") Then
                                If IsDate(CboValue10.Text) Then
                                    ' Row 10 comparisons need a date that IsDate accepts, or an
                                    ' empty box.
                                    SQLStr = SQLStr + DateFilterFieldName(ReplaceChars(CboField10.Text), CboFilter10.Text, CDate(CboValue10.Text)) + " " + getRadioVal(10) + " "
                                ElseIf CboValue10.Text = vbNullString Or CboValue10.Text Is vbNullString Or Len(CboValue10.Text) = 0 Then
                                    SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField10.Text), CboValue10.Text, CboFilter10.Text) + " " + getRadioVal(10) + " "
                                Else
                                    MessageBox.Show("Please enter date values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    CboValue10.Text = vbNullString
                                    CboValue10.Focus()
                                    Exit Sub
                                End If
                            Else
                                If CboValue10.Visible = False Then
                                    ' When row 10's value box is hidden, Today is the date it
                                    ' uses.
                                    SQLStr = SQLStr + DateFilterFieldName(ReplaceChars(CboField10.Text), CboFilter10.Text, Today) + " " + getRadioVal(10) + " "
                                Else
                                    MessageBox.Show("Please enter date values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    CboValue10.Text = vbNullString
                                    CboValue10.Focus()
                                    Exit Sub
                                End If
                            End If

                        ElseIf CboField10.Text.Contains(" (S)") Then
                            ' Row 10 text values go to StringFilterVal without a check.
                            SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField10.Text), CboValue10.Text, CboFilter10.Text) + " " + getRadioVal(10) + " "
                        End If
                    End If

                ' Row 11 is the last row read; its clause and radio text end the string that the
                ' trims below work on.
                Case 11
                    If CboFilter11.Text <> vbNullString Then
                        If CboField11.Text.Contains(" (N)") Then
                            If IsNumeric(CboValue11.Text) Then
                                ' For example, "42" is written as "42", followed by
                                ' getRadioVal(11) and a space that the first trim removes.
                                SQLStr = SQLStr + "[" + ReplaceChars(CboField11.Text) + "] " + NumericFilterVal(CboFilter11.Text) + " " + CDbl(CboValue11.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) + " " + getRadioVal(11) + " "
                            ElseIf CboValue11.Text = vbNullString Or CboValue11.Text Is vbNullString Or Len(CboValue11.Text) = 0 Then
                                SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField11.Text), CboValue11.Text, CboFilter11.Text) + " " + getRadioVal(11) + " "
                            Else
                                MessageBox.Show("Please enter numeric values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                CboValue11.Text = vbNullString
                                CboValue11.Focus()
                                Exit Sub
                            End If

                        ElseIf CboField11.Text.Contains(" (C)") Then
                            If IsNumeric(CboValue11.Text) Then
                                ' Row 11's (C) branch writes "0.5" as "0.5".
                                SQLStr = SQLStr + ReplaceChars(CboField11.Text) + " " + NumericFilterVal(CboFilter11.Text) + " " + CDbl(CboValue11.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) + " " + getRadioVal(11) + " "
                            Else
                                MessageBox.Show("Please enter numeric values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                CboValue11.Text = vbNullString
                                CboValue11.Focus()
                                Exit Sub
                            End If

                        ElseIf CboField11.Text.Contains(" (D)") Then
                            If CboFilter11.Text.Contains("equals") Or CboFilter11.Text.Contains("does not equals") Or
                               CboFilter11.Text.Contains("less than") Or CboFilter11.Text.Contains("less than or equals") Or
                               CboFilter11.Text.Contains("greater than") Or CboFilter11.Text.Contains("greater than or equals") Then
                                If IsDate(CboValue11.Text) Then
                                    ' A valid date in row 11 becomes the final clause through
                                    ' DateFilterFieldName.
                                    SQLStr = SQLStr + DateFilterFieldName(ReplaceChars(CboField11.Text), CboFilter11.Text, CDate(CboValue11.Text)) + " " + getRadioVal(11) + " "
                                ElseIf CboValue11.Text = vbNullString Or CboValue11.Text Is vbNullString Or Len(CboValue11.Text) = 0 Then
                                    SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField11.Text), CboValue11.Text, CboFilter11.Text) + " " + getRadioVal(11) + " "
                                Else
                                    MessageBox.Show("Please enter date values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    CboValue11.Text = vbNullString
                                    CboValue11.Focus()
                                    Exit Sub
                                End If
                            Else
                                If CboValue11.Visible = False Then
                                    ' When CboValue11 is hidden, Today is passed for row 11.
                                    SQLStr = SQLStr + DateFilterFieldName(ReplaceChars(CboField11.Text), CboFilter11.Text, Today) + " " + getRadioVal(11) + " "
                                Else
                                    MessageBox.Show("Please enter date values", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    CboValue11.Text = vbNullString
                                    CboValue11.Focus()
                                    Exit Sub
                                End If
                            End If

                        ElseIf CboField11.Text.Contains(" (S)") Then
                            ' Row 11 text values are taken as typed.
                            SQLStr = SQLStr + StringFilterVal(ReplaceChars(CboField11.Text), CboValue11.Text, CboFilter11.Text) + " " + getRadioVal(11) + " "
                        End If
                    End If
            End Select
        Next
        ' IsNot against vbNullString tests whether SQLStr is still Nothing. Any row that added
        ' text, even only its radio text and spaces, makes this true.
        If SQLStr IsNot vbNullString Then
            ' Trailing spaces are removed first, so the letter trims below can reach the last
            ' word.
            SQLStr = SQLStr.TrimEnd(" "c)
            ' This removes any trailing run of the characters O and R. For example, "[Qty] > 5 OR"
            ' becomes "[Qty] > 5 ". It works on characters, not words, so it strips whatever final
            ' O and R letters are present.
            SQLStr = SQLStr.TrimEnd("O"c, "R"c)
            ' Next, any trailing run of A, N and D is removed. For example, "[Qty] > 5 AND"
            ' becomes "[Qty] > 5 ", because the O/R trim before it stopped at the final D. The
            ' space left in front of a removed word is not trimmed again.
            SQLStr = SQLStr.TrimEnd("A"c, "N"c, "D"c)
            ' Callers read the finished filter from this global after the form closes.
            GlobalVariable1.gSoAPAnalyticalFilter = SQLStr
        Else
            ' Nothing rather than an empty string marks that no row was filled in.
            GlobalVariable1.gSoAPAnalyticalFilter = Nothing
        End If
        ' Reached only when every filled row passed its check, whether or not a filter was built.
        Me.Close()

    End Sub

End Class
