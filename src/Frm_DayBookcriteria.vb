''' <summary>
''' Runs a five-row filter dialog where each row picks a field, an operator and a value, joined to
''' the next row by an AND or OR option. On load every box is emptied and the field boxes get
''' PartyName, Narration and Amount. Picking a field refills that row's operator list and blanks its
''' value, using the host application's ScreenUpdating and DisplayAlerts flags around the change. OK
''' joins the filled rows into one text expression and stores it in GlobalVariable1.Ext_Qry, while
''' Cancel stores an empty string there, and both close the form.
''' </summary>
Public Class Frm_DayBookcriteria

    Dim FinalFile_Path As String = Nothing
    Dim Ledger As String = Nothing
    Dim LedgerName As String = Nothing

    ''' <summary>
    ''' Clears value, operator and field boxes, then fills the field lists, so each row starts with
    ''' no field, no operator choices and no value until the user picks a field.
    ''' </summary>
    Private Sub Frm_DayBookcriteria_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ClearField()
        ClearFilter()
        ClearValue()
        ' Any exception raised while filling the field lists is caught and discarded, so the form
        ' still opens, possibly with some field boxes only partly filled.
        Try
            Field()
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Builds one expression from up to five rows, each shaped as "$Field Operator Value
    ''' Connector", and writes it to the shared Ext_Qry value before closing.
    ''' </summary>
    Private Sub buttonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOK.Click

        Dim Str1 As String = Nothing
        Dim Str2 As String = Nothing
        Dim Str3 As String = Nothing
        Dim Str4 As String = Nothing
        Dim Str5 As String = Nothing
        Dim ExtStr As String = Nothing

        ' Each pass of the loop handles exactly one row through its own Case branch, so rows are
        ' always joined in order 1 to 5 whatever order the user filled them in.
        For i = 1 To 5

            Select Case (i)
                Case 1
                    Dim T1 As String = Nothing
                    Dim C1 As String = Nothing
                    Dim D1 As String = Nothing
                    ' A row counts only when its operator box has text; a row with a field and
                    ' value but no operator leaves its StrN as Nothing and adds nothing but
                    ' spacing to the result.
                    If (Not CboFilter1.Text = Nothing) Then
                        T1 = CboField1.Text
                        C1 = CboFilter1.Text
                        D1 = CboValue1.Text
                        Dim A1 As String = Nothing
                        Dim O1 As String = Nothing
                        ' Because of the ElseIf, at most one of A1 and O1 is set and the other
                        ' stays Nothing, which joins as an empty string and leaves an extra space
                        ' at the end of the row text.
                        If OptAnd1.Checked = True Then
                            A1 = "AND"
                        ElseIf OptOr1.Checked = True Then
                            O1 = "OR"
                        End If


                        ' Amount values are left unquoted, so the value is copied in as typed.
                        If CboField1.SelectedItem.ToString() = "Amount" Then
                            ' Example: Amount, Greater Than, 500 with OR checked gives "$Amount
                            ' Greater Than 500  OR", the double space coming from the unset A1.
                            Str1 = "$" & T1 & " " & C1 & " " & D1 & " " & A1 & " " & O1
                        Else
                            ' Text fields get the value wrapped in double quotes: PartyName,
                            ' Containing, ABC with AND checked gives "$PartyName Containing "ABC"
                            ' AND " with a trailing space from the unset O1.
                            Str1 = "$" & T1 & " " & C1 & " " & """" & D1 & """" & " " & A1 & " " & O1
                        End If

                    End If
                ' Rows 2 to 5 repeat the row 1 logic against their own numbered field, operator,
                ' value and option controls.
                Case 2

                    Dim T2 As String = Nothing
                    Dim C2 As String = Nothing
                    Dim D2 As String = Nothing
                    If (Not CboFilter2.Text = Nothing) Then
                        T2 = CboField2.Text
                        C2 = CboFilter2.Text
                        D2 = CboValue2.Text
                        Dim A2 As String = Nothing
                        Dim O2 As String = Nothing
                        If OptAnd2.Checked = True Then
                            A2 = "AND"
                        ElseIf OptOr2.Checked = True Then
                            O2 = "OR"
                        End If


                        If CboField2.SelectedItem.ToString() = "Amount" Then
                            Str2 = "$" & T2 & " " & C2 & " " & D2 & " " & A2 & " " & O2
                        Else
                            Str2 = "$" & T2 & " " & C2 & " " & """" & D2 & """" & " " & A2 & " " & O2
                        End If

                    End If
                Case 3
                    Dim T3 As String = Nothing
                    Dim C3 As String = Nothing
                    Dim D3 As String = Nothing
                    If (Not CboFilter3.Text = Nothing) Then
                        T3 = CboField3.Text
                        C3 = CboFilter3.Text
                        D3 = CboValue3.Text
                        Dim A3 As String = Nothing
                        Dim O3 As String = Nothing
                        If OptAnd3.Checked = True Then
                            A3 = "AND"
                        ElseIf OptOr3.Checked = True Then
                            O3 = "OR"
                        End If


                        If CboField3.SelectedItem.ToString() = "Amount" Then
                            Str3 = "$" & T3 & " " & C3 & " " & D3 & " " & A3 & " " & O3
                        Else
                            Str3 = "$" & T3 & " " & C3 & " " & """" & D3 & """" & " " & A3 & " " & O3
                        End If

                    End If
                Case 4

                    Dim T4 As String = Nothing
                    Dim C4 As String = Nothing
                    Dim D4 As String = Nothing
                    If (Not CboFilter4.Text = Nothing) Then
                        T4 = CboField4.Text
                        C4 = CboFilter4.Text
                        D4 = CboValue4.Text
                        Dim A4 As String = Nothing
                        Dim O4 As String = Nothing
                        If OptAnd4.Checked = True Then
                            A4 = "AND"
                        ElseIf OptOr4.Checked = True Then
                            O4 = "OR"
                        End If


                        If CboField4.SelectedItem.ToString() = "Amount" Then
                            Str4 = "$" & T4 & " " & C4 & " " & D4 & " " & A4 & " " & O4
                        Else
                            Str4 = "$" & T4 & " " & C4 & " " & """" & D4 & """" & " " & A4 & " " & O4
                        End If

                    End If
                Case 5

                    Dim T5 As String = Nothing
                    Dim C5 As String = Nothing
                    Dim D5 As String = Nothing
                    If (Not CboFilter5.Text = Nothing) Then
                        T5 = CboField5.Text
                        C5 = CboFilter5.Text
                        D5 = CboValue5.Text
                        Dim A5 As String = Nothing
                        Dim O5 As String = Nothing
                        If OptAnd5.Checked = True Then
                            A5 = "AND"
                        ElseIf OptOr5.Checked = True Then
                            O5 = "OR"
                        End If

                        If CboField5.SelectedItem.ToString() = "Amount" Then
                            Str5 = "$" & T5 & " " & C5 & " " & D5 & " " & A5 & " " & O5
                        Else
                            Str5 = "$" & T5 & " " & C5 & " " & """" & D5 & """" & " " & A5 & " " & O5
                        End If

                    End If
            End Select
        Next

        ' Rows left as Nothing join as empty strings, so gaps stay as runs of spaces: with only
        ' rows 1 and 3 filled the text is Str1, two spaces, Str3 and three trailing spaces.
        ExtStr = Str1 & " " & Str2 & " " & Str3 & " " & Str4 & " " & Str5
        ' A string built with the & operator is never Nothing, so this branch is the one taken
        ' even when no row was filled and ExtStr is only four spaces.
        If ExtStr IsNot Nothing Then
            ' Trailing spaces go first so that the letters of a final connector are at the very
            ' end and can be reached by the next two trims.
            ExtStr = ExtStr.TrimEnd(" "c)
            ' TrimEnd removes any trailing run of the letters O and R rather than the word, so
            ' "...500 OR" becomes "...500 " with its space kept.
            ExtStr = ExtStr.TrimEnd("O"c, "R"c)
            ' Run after the OR trim; for a last row ending "...\"ABC\" AND" the letters A, N and D
            ' are stripped, leaving "...\"ABC\" " because spaces are not trimmed again here.
            ExtStr = ExtStr.TrimEnd("A"c, "N"c, "D"c)
            ' The built expression is handed on only through this shared global, which is the
            ' form's sole output on OK.
            Global.T_CAAT.GlobalVariable1.Ext_Qry = ExtStr
        Else
            ExtStr = Nothing
        End If

        ' Closing after the global is set means the stored value is already in place when the form
        ' goes away.
        Me.Close()


    End Sub

    ''' <summary>
    ''' Cancel discards whatever rows were filled and reports no criteria.
    ''' </summary>
    Private Sub buttonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
        Me.Close()
        ' Setting Ext_Qry to an empty string replaces any expression left by an earlier OK, so a
        ' cancelled run reports no filter.
        Global.T_CAAT.GlobalVariable1.Ext_Qry = ""
    End Sub

    Private Sub buttonHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonHelp.Click

    End Sub

    ''' <summary>
    ''' Empties both the typed text and the drop-down list of every value box.
    ''' </summary>
    Private Sub ClearValue()

        CboValue1.Text = ""
        CboValue2.Text = ""
        CboValue3.Text = ""
        CboValue4.Text = ""
        CboValue5.Text = ""
        CboValue1.Items.Clear()
        CboValue2.Items.Clear()
        CboValue3.Items.Clear()
        CboValue4.Items.Clear()
        CboValue5.Items.Clear()

    End Sub
    ''' <summary>
    ''' Empties the typed text and list of every operator box; with the operator text empty, OK
    ''' skips every row until the user picks operators again.
    ''' </summary>
    Private Sub ClearFilter()

        CboFilter1.Text = ""
        CboFilter2.Text = ""
        CboFilter3.Text = ""
        CboFilter4.Text = ""
        CboFilter5.Text = ""
        CboFilter1.Items.Clear()
        CboFilter2.Items.Clear()
        CboFilter3.Items.Clear()
        CboFilter4.Items.Clear()
        CboFilter5.Items.Clear()
    End Sub
    ''' <summary>
    ''' Empties the typed text and list of every field box, so Field adds its entries to empty lists
    ''' instead of after earlier ones.
    ''' </summary>
    Private Sub ClearField()

        CboField1.Text = ""
        CboField2.Text = ""
        CboField3.Text = ""
        CboField4.Text = ""
        CboField5.Text = ""
        CboField1.Items.Clear()
        CboField2.Items.Clear()
        CboField3.Items.Clear()
        CboField4.Items.Clear()
        CboField5.Items.Clear()

    End Sub

    ''' <summary>
    ''' Gives every row the same three fields; the operator handlers below have a branch for each of
    ''' them.
    ''' </summary>
    Private Sub Field()
        CboField1.Items.Add("PartyName")
        CboField1.Items.Add("Narration")
        CboField1.Items.Add("Amount")

        CboField2.Items.Add("PartyName")
        CboField2.Items.Add("Narration")
        CboField2.Items.Add("Amount")

        CboField3.Items.Add("PartyName")
        CboField3.Items.Add("Narration")
        CboField3.Items.Add("Amount")

        CboField4.Items.Add("PartyName")
        CboField4.Items.Add("Narration")
        CboField4.Items.Add("Amount")

        CboField5.Items.Add("PartyName")
        CboField5.Items.Add("Narration")
        CboField5.Items.Add("Amount")


    End Sub

    ''' <summary>
    ''' Fills every field box with Debit, Credit and Narration; the operator handlers match only
    ''' Amount, Narration and PartyName, so choosing Debit or Credit here would leave that row's
    ''' operator list as it was.
    ''' </summary>
    Private Sub Field1()

        CboField1.Items.Add("Debit")
        CboField1.Items.Add("Credit")
        CboField1.Items.Add("Narration")

        CboField2.Items.Add("Debit")
        CboField2.Items.Add("Credit")
        CboField2.Items.Add("Narration")

        CboField3.Items.Add("Debit")
        CboField3.Items.Add("Credit")
        CboField3.Items.Add("Narration")

        CboField4.Items.Add("Debit")
        CboField4.Items.Add("Credit")
        CboField4.Items.Add("Narration")

        CboField5.Items.Add("Debit")
        CboField5.Items.Add("Credit")
        CboField5.Items.Add("Narration")

    End Sub

    ''' <summary>
    ''' Refills row 1's operator list to suit the chosen field and blanks the row's value, so an
    ''' operator or value chosen for a previous field is not carried over.
    ''' </summary>
    Private Sub CboField1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboField1.SelectedIndexChanged
        ' The host application's screen updates and alerts are switched off during the change and
        ' switched back on at the end of the handler.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' Amount gets four comparison operators, including Greater Than and Lesser Than, but none
        ' of the text-matching ones.
        If CboField1.SelectedItem.ToString() = "Amount" Then
            CboFilter1.Items.Clear()
            CboFilter1.Text = ""
            CboFilter1.Items.Add("Equals")
            CboFilter1.Items.Add("Not Equals")
            CboFilter1.Items.Add("Greater Than")
            CboFilter1.Items.Add("Lesser Than")

            CboValue1.Items.Clear()
            CboValue1.Text = ""
        ElseIf CboField1.SelectedItem.ToString() = "Narration" Then
            CboFilter1.Items.Clear()
            CboFilter1.Text = ""
            CboFilter1.Items.Add("Equals")
            CboFilter1.Items.Add("Containing")
            CboFilter1.Items.Add("Starting With")
            CboFilter1.Items.Add("Ending With")
            CboFilter1.Items.Add("Not Equals")
            CboFilter1.Items.Add("Not Containing")
            CboFilter1.Items.Add("Not Starting With")
            CboFilter1.Items.Add("Not Ending With")

            CboValue1.Items.Clear()
            CboValue1.Text = ""
        ElseIf CboField1.SelectedItem.ToString() = "PartyName" Then
            CboFilter1.Items.Clear()
            CboFilter1.Text = ""
            CboFilter1.Items.Add("Equals")
            CboFilter1.Items.Add("Containing")
            CboFilter1.Items.Add("Starting With")
            CboFilter1.Items.Add("Ending With")
            CboFilter1.Items.Add("Not Equals")
            CboFilter1.Items.Add("Not Containing")
            CboFilter1.Items.Add("Not Starting With")
            CboFilter1.Items.Add("Not Ending With")
            CboValue1.Items.Clear()
            CboValue1.Text = ""

        End If
        ' Alerts and screen updating are turned back on in the reverse order they were turned off.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub
    ''' <summary>
    ''' Same field-to-operator mapping as row 1, applied to CboFilter2 and CboValue2 when CboField2
    ''' changes.
    ''' </summary>
    Private Sub CboField2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboField2.SelectedIndexChanged
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        If CboField2.SelectedItem.ToString() = "Amount" Then
            CboFilter2.Items.Clear()
            CboFilter2.Text = ""
            CboFilter2.Items.Add("Equals")
            CboFilter2.Items.Add("Not Equals")
            CboFilter2.Items.Add("Greater Than")
            CboFilter2.Items.Add("Lesser Than")

            CboValue2.Items.Clear()
            CboValue2.Text = ""
        ElseIf CboField2.SelectedItem.ToString() = "Narration" Then
            CboFilter2.Items.Clear()
            CboFilter2.Text = ""
            CboFilter2.Items.Add("Equals")
            CboFilter2.Items.Add("Containing")
            CboFilter2.Items.Add("Starting With")
            CboFilter2.Items.Add("Ending With")
            CboFilter2.Items.Add("Not Equals")
            CboFilter2.Items.Add("Not Containing")
            CboFilter2.Items.Add("Not Starting With")
            CboFilter2.Items.Add("Not Ending With")

            CboValue2.Items.Clear()
            CboValue2.Text = ""
        ElseIf CboField2.SelectedItem.ToString() = "PartyName" Then
            CboFilter2.Items.Clear()
            CboFilter2.Text = ""
            CboFilter2.Items.Add("Equals")
            CboFilter2.Items.Add("Containing")
            CboFilter2.Items.Add("Starting With")
            CboFilter2.Items.Add("Ending With")
            CboFilter2.Items.Add("Not Equals")
            CboFilter2.Items.Add("Not Containing")
            CboFilter2.Items.Add("Not Starting With")
            CboFilter2.Items.Add("Not Ending With")
            CboValue2.Items.Clear()
            CboValue2.Text = ""

        End If
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
    ''' <summary>
    ''' Same field-to-operator mapping as row 1, applied to CboFilter3 and CboValue3 when CboField3
    ''' changes.
    ''' </summary>
    Private Sub CboField3_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboField3.SelectedIndexChanged
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        If CboField3.SelectedItem.ToString() = "Amount" Then
            CboFilter3.Items.Clear()
            CboFilter3.Text = ""
            CboFilter3.Items.Add("Equals")
            CboFilter3.Items.Add("Not Equals")
            CboFilter3.Items.Add("Greater Than")
            CboFilter3.Items.Add("Lesser Than")

            CboValue3.Items.Clear()
            CboValue3.Text = ""
        ElseIf CboField3.SelectedItem.ToString() = "Narration" Then
            CboFilter3.Items.Clear()
            CboFilter3.Text = ""
            CboFilter3.Items.Add("Equals")
            CboFilter3.Items.Add("Containing")
            CboFilter3.Items.Add("Starting With")
            CboFilter3.Items.Add("Ending With")
            CboFilter3.Items.Add("Not Equals")
            CboFilter3.Items.Add("Not Containing")
            CboFilter3.Items.Add("Not Starting With")
            CboFilter3.Items.Add("Not Ending With")

            CboValue3.Items.Clear()
            CboValue3.Text = ""
        ElseIf CboField3.SelectedItem.ToString() = "PartyName" Then
            CboFilter3.Items.Clear()
            CboFilter3.Text = ""
            CboFilter3.Items.Add("Equals")
            CboFilter3.Items.Add("Containing")
            CboFilter3.Items.Add("Starting With")
            CboFilter3.Items.Add("Ending With")
            CboFilter3.Items.Add("Not Equals")
            CboFilter3.Items.Add("Not Containing")
            CboFilter3.Items.Add("Not Starting With")
            CboFilter3.Items.Add("Not Ending With")
            CboValue3.Items.Clear()
            CboValue3.Text = ""

        End If

        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Same field-to-operator mapping as row 1, applied to CboFilter4 and CboValue4 when CboField4
    ''' changes.
    ''' </summary>
    Private Sub CboField4_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboField4.SelectedIndexChanged
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        If CboField4.SelectedItem.ToString() = "Amount" Then
            CboFilter4.Items.Clear()
            CboFilter4.Text = ""
            CboFilter4.Items.Add("Equals")
            CboFilter4.Items.Add("Not Equals")
            CboFilter4.Items.Add("Greater Than")
            CboFilter4.Items.Add("Lesser Than")

            CboValue4.Items.Clear()
            CboValue4.Text = ""
        ElseIf CboField4.SelectedItem.ToString() = "Narration" Then
            CboFilter4.Items.Clear()
            CboFilter4.Text = ""
            CboFilter4.Items.Add("Equals")
            CboFilter4.Items.Add("Containing")
            CboFilter4.Items.Add("Starting With")
            CboFilter4.Items.Add("Ending With")
            CboFilter4.Items.Add("Not Equals")
            CboFilter4.Items.Add("Not Containing")
            CboFilter4.Items.Add("Not Starting With")
            CboFilter4.Items.Add("Not Ending With")

            CboValue4.Items.Clear()
            CboValue4.Text = ""
        ElseIf CboField4.SelectedItem.ToString() = "PartyName" Then
            CboFilter4.Items.Clear()
            CboFilter4.Text = ""
            CboFilter4.Items.Add("Equals")
            CboFilter4.Items.Add("Containing")
            CboFilter4.Items.Add("Starting With")
            CboFilter4.Items.Add("Ending With")
            CboFilter4.Items.Add("Not Equals")
            CboFilter4.Items.Add("Not Containing")
            CboFilter4.Items.Add("Not Starting With")
            CboFilter4.Items.Add("Not Ending With")
            CboValue4.Items.Clear()
            CboValue4.Text = ""

        End If
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Same field-to-operator mapping as row 1, applied to CboFilter5 and CboValue5 when CboField5
    ''' changes; a field other than the three named leaves both boxes untouched.
    ''' </summary>
    Private Sub CboField5_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboField5.SelectedIndexChanged
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        If CboField5.SelectedItem.ToString() = "Amount" Then
            CboFilter5.Items.Clear()
            CboFilter5.Text = ""
            CboFilter5.Items.Add("Equals")
            CboFilter5.Items.Add("Not Equals")
            CboFilter5.Items.Add("Greater Than")
            CboFilter5.Items.Add("Lesser Than")

            CboValue5.Items.Clear()
            CboValue5.Text = ""
        ElseIf CboField5.SelectedItem.ToString() = "Narration" Then
            CboFilter5.Items.Clear()
            CboFilter5.Text = ""
            CboFilter5.Items.Add("Equals")
            CboFilter5.Items.Add("Containing")
            CboFilter5.Items.Add("Starting With")
            CboFilter5.Items.Add("Ending With")
            CboFilter5.Items.Add("Not Equals")
            CboFilter5.Items.Add("Not Containing")
            CboFilter5.Items.Add("Not Starting With")
            CboFilter5.Items.Add("Not Ending With")

            CboValue5.Items.Clear()
            CboValue5.Text = ""
        ElseIf CboField5.SelectedItem.ToString() = "PartyName" Then
            CboFilter5.Items.Clear()
            CboFilter5.Text = ""
            CboFilter5.Items.Add("Equals")
            CboFilter5.Items.Add("Containing")
            CboFilter5.Items.Add("Starting With")
            CboFilter5.Items.Add("Ending With")
            CboFilter5.Items.Add("Not Equals")
            CboFilter5.Items.Add("Not Containing")
            CboFilter5.Items.Add("Not Starting With")
            CboFilter5.Items.Add("Not Ending With")
            CboValue5.Items.Clear()
            CboValue5.Text = ""

        End If

        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub


End Class
