' Lets the user choose how a cash in-flow/out-flow report is laid out, then hands those choices to
' shared program state before the form closes. On load the form fills three lists with the
' column-wise set of date, summary and group-by fields, then reads the cost category names over
' ODBC into Ary_ListOfCC. The four layout and statement CheckedChanged handlers each rebuild the
' same three lists from the current button states; for row-wise layout the category count decides
' how many numbered fields appear. Btn_Ok_Click copies the selections into bracketed field and
' query fragments, a summary-field list, a display mode, a save folder and a workbook name.
Imports System.ComponentModel

Public Class Frm_InOut_Condition

    ''' <summary>
    ''' Holds the cost category names read by ListOfCostCategory. Its Count (1 or more) sets how many
    ''' numbered Debit/Credit and CostCentre entries the row-wise lists get. With a count of 0,
    ''' the row-wise lists are left empty.
    ''' </summary>
    Dim Ary_ListOfCC As New ArrayList
    Dim Ary_Count_CC As New ArrayList

    ''' <summary>
    ''' Clears the saved location and file name, fills the lists with the column-wise defaults, then
    ''' loads the cost categories; any exception is swallowed and the form stays open with whatever
    ''' was filled so far.
    ''' </summary>
    Private Sub Frm_InOut_Condition_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' Reset so a location or name from an earlier run of the form does not carry into this
            ' one; Btn_Ok_Click sets them again.
            GlobalVariable1.DB_SaveLocation = Nothing
            GlobalVariable1.DB_FileName = Nothing

            GlobalVariable1.Stylize(Me)

            ' Assigning Checked can raise the statement handlers' CheckedChanged events, which
            ' rebuild the lists; at this point Ary_ListOfCC is still empty because
            ' ListOfCostCategory runs last.
            Rb_InFlowStatement.Checked = True
            Rb_OutFlow_Statement.Checked = True

            ' Whatever the handlers just built is discarded, and the column-wise lists with both
            ' Debit and Credit fields are filled below, whichever layout button is checked.
            Cbo_DB_SelectFld.Items.Clear()
            Cbo_GroupBy.Items.Clear()
            Chk_SummarisedOn.Items.Clear()

            Cbo_DB_SelectFld.Items.Add("Date")

            Chk_SummarisedOn.Items.Add("Debit")
            Chk_SummarisedOn.Items.Add("Credit")
            Chk_SummarisedOn.Items.Add("CC_Debit")
            Chk_SummarisedOn.Items.Add("CC_Credit")

            ' The placeholder sits at index 0, so SelectedIndex = 0 below shows it until the user
            ' picks a real field.
            Cbo_GroupBy.Items.Add("Please select group by field")
            Cbo_GroupBy.Items.Add("LedgerName")
            Cbo_GroupBy.Items.Add("Category")
            Cbo_GroupBy.Items.Add("CostCentre")

            Cbo_DB_SelectFld.SelectedIndex = 0
            Cbo_GroupBy.SelectedIndex = 0

            ' Categories are read after the lists are built, so the row-wise numbered fields only
            ' reflect the category count once a later CheckedChanged handler rebuilds the lists.
            ListOfCostCategory()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Closes without writing the layout, summary or group-by globals; only the two values cleared
    ''' in Load have changed.
    ''' </summary>
    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Publishes the user's choices to shared state and closes the form. With row-wise layout and
    ''' more than four categories it may first ask to confirm, and "No" returns with the form still
    ''' open.
    ''' </summary>
    Private Sub Btn_Ok_Click(sender As Object, e As EventArgs) Handles Btn_Ok.Click
        Dim Msg_Result As Object
        Try
            ' Cleared here and not set again in this method, so callers see Nothing in place of
            ' any earlier period type.
            gRePeriodType = Nothing

            ' Emptied before the checked summary fields are appended below, so entries from an
            ' earlier run never remain.
            Lst_SummarisedFld.Clear()
            If Rb_Row_Wise.Checked = True Then
                DB_DisplayResults = "Row-Wise"
                ' The prompt appears only at 5 or more categories and only when the form title is
                ' one of the two exact strings below; with any other title, row-wise proceeds
                ' without asking.
                If Ary_ListOfCC.Count > 4 Then
                    If Me.Text = "Day Book - Cost Centre" Then
                        Msg_Result = MessageBox.Show("Only Max. of 4 Cost centre allocation will be displayed in additional columns. Do you want to proceed? " & vbNewLine & " Click ""Yes"" to proceed." & vbNewLine & " Click ""No"" to exit.", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                        ' "Yes" falls through and continues with the remaining steps.
                        If Msg_Result = DialogResult.Yes Then

                        ElseIf Msg_Result = DialogResult.No Then
                            ' Leaves the form open, but gRePeriodType, Lst_SummarisedFld and
                            ' DB_DisplayResults have already been changed by the steps above.
                            Exit Sub
                        End If
                    ElseIf Me.Text = "Day Book - Bill-wise" Then
                        Msg_Result = MessageBox.Show("Only Max. of 3 Bill-wise allocation will be displayed in additional columns. Do you want to proceed? " & vbNewLine & " Click ""Yes"" to proceed." & vbNewLine & " Click ""No"" to exit.", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                        If Msg_Result = DialogResult.Yes Then

                        ElseIf Msg_Result = DialogResult.No Then
                            Exit Sub
                        End If
                    End If
                End If
            ElseIf Rb_Column_Wise.Checked = True Then
                ' If neither layout button is checked, DB_DisplayResults keeps whatever value it
                ' already held.
                DB_DisplayResults = "Column-Wise"
            End If

            ' Month-wise output does not ask for a folder; every other DB_TabPages value opens the
            ' folder browser.
            If DB_TabPages = "Month-Wise" Then

            Else
                ' If the dialog is cancelled, DB_SaveLocation is not assigned and keeps whatever
                ' value it already held.
                If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                    DB_SaveLocation = FolderBrowserDialog1.SelectedPath
                End If
            End If

            ' "One" does not record which statement was chosen, so callers that need the side must
            ' read it elsewhere.
            If Rb_InFlowStatement.Checked = True And Rb_OutFlow_Statement.Checked = True Then
                InOut_Statement = "Both"
            Else
                InOut_Statement = "One"
            End If

            Try
                ' Fields are added in the order they appear in the checked list, not the order
                ' they were ticked.
                For L As Integer = 0 To Chk_SummarisedOn.CheckedItems.Count - 1
                    Lst_SummarisedFld.Add(Chk_SummarisedOn.CheckedItems.Item(L).ToString)
                Next
            Catch ex As Exception

            End Try
            Try
                ' Square brackets quote the name as a SQL identifier. With "Date" selected this
                ' gives "[Date]".
                gReFirstFld = "[" & Cbo_DB_SelectFld.SelectedItem & "]"
                ' Example: choosing "LedgerName" gives "[LedgerName],(Count(isnull([LedgerName])))
                ' As [Cnt_LedgerName]". The text is not checked here, so leaving the placeholder
                ' selected sends "[Please select group by field]" into the fragment unchanged.
                gReGroupByQry = "[" & Cbo_GroupBy.SelectedItem & "],(Count(isnull([" & Cbo_GroupBy.SelectedItem & "]))) As [Cnt_" & Cbo_GroupBy.SelectedItem & "]"
                gReGroupBy = "[" & Cbo_GroupBy.SelectedItem & "]"
                ' Trim removes leading and trailing spaces from the typed workbook name; an empty
                ' box gives an empty name.
                DB_FileName = Trim(Txt_WorkbookName.Text)
            Catch ex As Exception

            End Try
            ' Reached only when no exception escaped the steps above; otherwise the outer Catch
            ' swallows it and the form stays open.
            Me.Close()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Fills Ary_ListOfCC with one entry per row returned by the category query. On any failure the
    ''' list ends up empty (or partly filled if rows were being copied), and the row-wise handlers
    ''' then build no fields.
    ''' </summary>
    Private Sub ListOfCostCategory()
        ' Cleared first so repeated calls replace the list and never append duplicates.
        Ary_ListOfCC.Clear()
        Try
            Dim SqlCon As New Odbc.OdbcConnection
            Dim dt_Ledger As New DataTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one; the DSN chosen must
                ' match the process bitness, since ODBC drivers are loaded per bitness.
                If IntPtr.Size = 4 Then
                    ' 32-bit
                    SqlCon = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    ' 64-bit
                    SqlCon = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            Dim str As String = ""
            ' Only the first selected column is used below, so the query selects just the $Name
            ' column of each row.
            str = "Select $Name From CostCategory"
            ' Open sits outside the inner Try, so a failed connection skips the Fill and lands in
            ' the outer Catch with Ary_ListOfCC still empty.
            SqlCon.Open()
            Try
                Dim da As Odbc.OdbcDataAdapter
                da = New Odbc.OdbcDataAdapter(str, SqlCon)
                da.Fill(dt_Ledger)
            Finally
                SqlCon.Close()
            End Try
            ' Only column 0 of each row is copied, so Ary_ListOfCC.Count equals the number of rows
            ' returned.
            For Each dbRow As DataRow In dt_Ledger.Rows
                Ary_ListOfCC.Add(dbRow(0))
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the three lists for column-wise layout. Column-wise fields do not depend on the
    ''' category count; the statement buttons alone choose which Debit/Credit fields appear.
    ''' </summary>
    Private Sub Rb_Column_Wise_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Column_Wise.CheckedChanged
        ' CheckedChanged also fires when the button is unchecked; the guard ignores that case so
        ' the other layout's handler does the rebuild.
        If Rb_Column_Wise.Checked = True Then
            Cbo_DB_SelectFld.Items.Clear()
            Chk_SummarisedOn.Items.Clear()
            Cbo_GroupBy.Items.Clear()
            Try
                ' Both statements give four summary fields; inflow alone keeps only Credit and
                ' CC_Credit; outflow alone keeps only Debit and CC_Debit. The group-by list is the
                ' same in all three cases.
                If Rb_InFlowStatement.Checked = True And Rb_OutFlow_Statement.Checked = True Then
                    Cbo_DB_SelectFld.Items.Add("Date")

                    Chk_SummarisedOn.Items.Add("Debit")
                    Chk_SummarisedOn.Items.Add("Credit")
                    Chk_SummarisedOn.Items.Add("CC_Debit")
                    Chk_SummarisedOn.Items.Add("CC_Credit")

                    Cbo_GroupBy.Items.Add("Please select group by field")
                    Cbo_GroupBy.Items.Add("LedgerName")
                    Cbo_GroupBy.Items.Add("Category")
                    Cbo_GroupBy.Items.Add("CostCentre")

                ElseIf Rb_InFlowStatement.Checked = True Then
                    ' Inflow only: the Credit fields are kept, since this branch offers no Debit
                    ' fields.
                    Cbo_DB_SelectFld.Items.Add("Date")

                    Chk_SummarisedOn.Items.Add("Credit")
                    Chk_SummarisedOn.Items.Add("CC_Credit")

                    Cbo_GroupBy.Items.Add("Please select group by field")
                    Cbo_GroupBy.Items.Add("LedgerName")
                    Cbo_GroupBy.Items.Add("Category")
                    Cbo_GroupBy.Items.Add("CostCentre")

                ElseIf Rb_OutFlow_Statement.Checked = True Then
                    ' Outflow only: the Debit fields are kept, since this branch offers no Credit
                    ' fields.
                    Cbo_DB_SelectFld.Items.Add("Date")

                    Chk_SummarisedOn.Items.Add("Debit")
                    Chk_SummarisedOn.Items.Add("CC_Debit")

                    Cbo_GroupBy.Items.Add("Please select group by field")
                    Cbo_GroupBy.Items.Add("LedgerName")
                    Cbo_GroupBy.Items.Add("Category")
                    Cbo_GroupBy.Items.Add("CostCentre")
                End If
            Catch ex As Exception

            End Try
            Try
                ' When no statement button is checked the lists are empty and index 0 is out of
                ' range; the exception is caught and nothing is selected.
                Cbo_DB_SelectFld.SelectedIndex = 0
                Cbo_GroupBy.SelectedIndex = 0
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Row-wise gives one numbered Debit/Credit suffix and one CostCentre entry per cost category,
    ''' capped at three. Example: 2 categories give Debit, Debit1, Debit2 (plus the matching Credit
    ''' entries when both statements are on) and group-by CostCentre1, CostCentre2. A count of 0
    ''' leaves the lists empty.
    ''' </summary>
    Private Sub Rb_Row_Wise_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Row_Wise.CheckedChanged
        ' Runs only on becoming checked, for the same reason as in the column-wise handler.
        If Rb_Row_Wise.Checked = True Then
            Cbo_DB_SelectFld.Items.Clear()
            Chk_SummarisedOn.Items.Clear()
            Cbo_GroupBy.Items.Clear()

            Try
                ' Both statements: each numbered suffix adds a Debit/Credit pair to the summary
                ' list, for 2 × (suffixes + 1) entries; 3 or more categories give 8 entries.
                If Rb_InFlowStatement.Checked = True And Rb_OutFlow_Statement.Checked = True Then
                    ' The 4-or-more branch and the 3 branch add identical fields; this is where
                    ' the cap at three numbered columns is enforced.
                    If Ary_ListOfCC.Count >= 4 Then
                        Cbo_DB_SelectFld.Items.Add("Date")

                        Chk_SummarisedOn.Items.Add("Debit")
                        Chk_SummarisedOn.Items.Add("Credit")
                        Chk_SummarisedOn.Items.Add("Debit1")
                        Chk_SummarisedOn.Items.Add("Credit1")
                        Chk_SummarisedOn.Items.Add("Debit2")
                        Chk_SummarisedOn.Items.Add("Credit2")
                        Chk_SummarisedOn.Items.Add("Debit3")
                        Chk_SummarisedOn.Items.Add("Credit3")

                        Cbo_GroupBy.Items.Add("Please select group by field")
                        Cbo_GroupBy.Items.Add("LedgerName")
                        Cbo_GroupBy.Items.Add("CostCentre1")
                        Cbo_GroupBy.Items.Add("CostCentre2")
                        Cbo_GroupBy.Items.Add("CostCentre3")
                    ElseIf Ary_ListOfCC.Count = 3 Then
                        Cbo_DB_SelectFld.Items.Add("Date")

                        Chk_SummarisedOn.Items.Add("Debit")
                        Chk_SummarisedOn.Items.Add("Credit")
                        Chk_SummarisedOn.Items.Add("Debit1")
                        Chk_SummarisedOn.Items.Add("Credit1")
                        Chk_SummarisedOn.Items.Add("Debit2")
                        Chk_SummarisedOn.Items.Add("Credit2")
                        Chk_SummarisedOn.Items.Add("Debit3")
                        Chk_SummarisedOn.Items.Add("Credit3")

                        Cbo_GroupBy.Items.Add("Please select group by field")
                        Cbo_GroupBy.Items.Add("LedgerName")
                        Cbo_GroupBy.Items.Add("CostCentre1")
                        Cbo_GroupBy.Items.Add("CostCentre2")
                        Cbo_GroupBy.Items.Add("CostCentre3")
                    ElseIf Ary_ListOfCC.Count = 2 Then
                        Cbo_DB_SelectFld.Items.Add("Date")

                        Chk_SummarisedOn.Items.Add("Debit")
                        Chk_SummarisedOn.Items.Add("Credit")
                        Chk_SummarisedOn.Items.Add("Debit1")
                        Chk_SummarisedOn.Items.Add("Credit1")
                        Chk_SummarisedOn.Items.Add("Debit2")
                        Chk_SummarisedOn.Items.Add("Credit2")

                        Cbo_GroupBy.Items.Add("Please select group by field")
                        Cbo_GroupBy.Items.Add("LedgerName")
                        Cbo_GroupBy.Items.Add("CostCentre1")
                        Cbo_GroupBy.Items.Add("CostCentre2")
                    ElseIf Ary_ListOfCC.Count = 1 Then
                        Cbo_DB_SelectFld.Items.Add("Date")

                        Chk_SummarisedOn.Items.Add("Debit")
                        Chk_SummarisedOn.Items.Add("Credit")
                        Chk_SummarisedOn.Items.Add("Debit1")
                        Chk_SummarisedOn.Items.Add("Credit1")

                        Cbo_GroupBy.Items.Add("Please select group by field")
                        Cbo_GroupBy.Items.Add("LedgerName")
                        Cbo_GroupBy.Items.Add("CostCentre1")
                    End If
                ElseIf Rb_InFlowStatement.Checked = True Then
                    ' Inflow only: the Credit series runs from the unnumbered field up to the
                    ' capped suffix, e.g. 2 categories give Credit, Credit1, Credit2.
                    If Ary_ListOfCC.Count >= 4 Then
                        Cbo_DB_SelectFld.Items.Add("Date")

                        Chk_SummarisedOn.Items.Add("Credit")
                        Chk_SummarisedOn.Items.Add("Credit1")
                        Chk_SummarisedOn.Items.Add("Credit2")
                        Chk_SummarisedOn.Items.Add("Credit3")

                        Cbo_GroupBy.Items.Add("Please select group by field")
                        Cbo_GroupBy.Items.Add("LedgerName")
                        Cbo_GroupBy.Items.Add("CostCentre1")
                        Cbo_GroupBy.Items.Add("CostCentre2")
                        Cbo_GroupBy.Items.Add("CostCentre3")
                    ElseIf Ary_ListOfCC.Count = 3 Then
                        Cbo_DB_SelectFld.Items.Add("Date")

                        Chk_SummarisedOn.Items.Add("Credit")
                        Chk_SummarisedOn.Items.Add("Credit1")
                        Chk_SummarisedOn.Items.Add("Credit2")
                        Chk_SummarisedOn.Items.Add("Credit3")

                        Cbo_GroupBy.Items.Add("Please select group by field")
                        Cbo_GroupBy.Items.Add("LedgerName")
                        Cbo_GroupBy.Items.Add("CostCentre1")
                        Cbo_GroupBy.Items.Add("CostCentre2")
                        Cbo_GroupBy.Items.Add("CostCentre3")
                    ElseIf Ary_ListOfCC.Count = 2 Then
                        Cbo_DB_SelectFld.Items.Add("Date")

                        Chk_SummarisedOn.Items.Add("Credit")
                        Chk_SummarisedOn.Items.Add("Credit1")
                        Chk_SummarisedOn.Items.Add("Credit2")

                        Cbo_GroupBy.Items.Add("Please select group by field")
                        Cbo_GroupBy.Items.Add("LedgerName")
                        Cbo_GroupBy.Items.Add("CostCentre1")
                        Cbo_GroupBy.Items.Add("CostCentre2")
                    ElseIf Ary_ListOfCC.Count = 1 Then
                        Cbo_DB_SelectFld.Items.Add("Date")

                        Chk_SummarisedOn.Items.Add("Credit")
                        Chk_SummarisedOn.Items.Add("Credit1")

                        Cbo_GroupBy.Items.Add("Please select group by field")
                        Cbo_GroupBy.Items.Add("LedgerName")
                        Cbo_GroupBy.Items.Add("CostCentre1")
                    End If
                ElseIf Rb_OutFlow_Statement.Checked = True Then
                    ' Outflow only: the Debit series follows the same count rule, e.g. 1 category
                    ' gives Debit, Debit1 and group-by CostCentre1.
                    If Ary_ListOfCC.Count >= 4 Then
                        Cbo_DB_SelectFld.Items.Add("Date")

                        Chk_SummarisedOn.Items.Add("Debit")
                        Chk_SummarisedOn.Items.Add("Debit1")
                        Chk_SummarisedOn.Items.Add("Debit2")
                        Chk_SummarisedOn.Items.Add("Debit3")

                        Cbo_GroupBy.Items.Add("Please select group by field")
                        Cbo_GroupBy.Items.Add("LedgerName")
                        Cbo_GroupBy.Items.Add("CostCentre1")
                        Cbo_GroupBy.Items.Add("CostCentre2")
                        Cbo_GroupBy.Items.Add("CostCentre3")
                    ElseIf Ary_ListOfCC.Count = 3 Then
                        Cbo_DB_SelectFld.Items.Add("Date")

                        Chk_SummarisedOn.Items.Add("Debit")
                        Chk_SummarisedOn.Items.Add("Debit1")
                        Chk_SummarisedOn.Items.Add("Debit2")
                        Chk_SummarisedOn.Items.Add("Debit3")

                        Cbo_GroupBy.Items.Add("Please select group by field")
                        Cbo_GroupBy.Items.Add("LedgerName")
                        Cbo_GroupBy.Items.Add("CostCentre1")
                        Cbo_GroupBy.Items.Add("CostCentre2")
                        Cbo_GroupBy.Items.Add("CostCentre3")
                    ElseIf Ary_ListOfCC.Count = 2 Then
                        Cbo_DB_SelectFld.Items.Add("Date")

                        Chk_SummarisedOn.Items.Add("Debit")
                        Chk_SummarisedOn.Items.Add("Debit1")
                        Chk_SummarisedOn.Items.Add("Debit2")

                        Cbo_GroupBy.Items.Add("Please select group by field")
                        Cbo_GroupBy.Items.Add("LedgerName")
                        Cbo_GroupBy.Items.Add("CostCentre1")
                        Cbo_GroupBy.Items.Add("CostCentre2")
                    ElseIf Ary_ListOfCC.Count = 1 Then
                        Cbo_DB_SelectFld.Items.Add("Date")

                        Chk_SummarisedOn.Items.Add("Debit")
                        Chk_SummarisedOn.Items.Add("Debit1")

                        Cbo_GroupBy.Items.Add("Please select group by field")
                        Cbo_GroupBy.Items.Add("LedgerName")
                        Cbo_GroupBy.Items.Add("CostCentre1")
                    End If
                End If
            Catch ex As Exception

            End Try

            Try
                ' With a category count of 0 no branch adds items, so these assignments throw and
                ' are swallowed, leaving both combo boxes without a selection.
                Cbo_DB_SelectFld.SelectedIndex = 0
                Cbo_GroupBy.SelectedIndex = 0
            Catch ex As Exception

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the lists when the inflow button changes, in either direction, using the current
    ''' state of both statement buttons and both layout buttons. The field tables match those in the
    ''' layout handlers and in Load, so a change to any list must be made in all of them.
    ''' </summary>
    Private Sub Rb_InFlowStatement_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_InFlowStatement.CheckedChanged
        ' Uses And, so both operands are evaluated; this branch needs both statements checked at
        ' once.
        If Rb_InFlowStatement.Checked = True And Rb_OutFlow_Statement.Checked = True Then
            Cbo_DB_SelectFld.Items.Clear()
            Chk_SummarisedOn.Items.Clear()
            Cbo_GroupBy.Items.Clear()
            ' If neither layout button is checked, the lists are cleared above and left empty.
            If Rb_Column_Wise.Checked = True Then
                Cbo_DB_SelectFld.Items.Add("Date")

                Chk_SummarisedOn.Items.Add("Debit")
                Chk_SummarisedOn.Items.Add("Credit")
                Chk_SummarisedOn.Items.Add("CC_Debit")
                Chk_SummarisedOn.Items.Add("CC_Credit")

                Cbo_GroupBy.Items.Add("Please select group by field")
                Cbo_GroupBy.Items.Add("LedgerName")
                Cbo_GroupBy.Items.Add("Category")
                Cbo_GroupBy.Items.Add("CostCentre")
            ElseIf Rb_Row_Wise.Checked = True Then
                ' Row-wise counts follow the same rule as Rb_Row_Wise_CheckedChanged: suffixes 1
                ' to min(count, 3), and nothing at all for a count of 0.
                If Ary_ListOfCC.Count >= 4 Then
                    Cbo_DB_SelectFld.Items.Add("Date")

                    Chk_SummarisedOn.Items.Add("Debit")
                    Chk_SummarisedOn.Items.Add("Credit")
                    Chk_SummarisedOn.Items.Add("Debit1")
                    Chk_SummarisedOn.Items.Add("Credit1")
                    Chk_SummarisedOn.Items.Add("Debit2")
                    Chk_SummarisedOn.Items.Add("Credit2")
                    Chk_SummarisedOn.Items.Add("Debit3")
                    Chk_SummarisedOn.Items.Add("Credit3")

                    Cbo_GroupBy.Items.Add("Please select group by field")
                    Cbo_GroupBy.Items.Add("LedgerName")
                    Cbo_GroupBy.Items.Add("CostCentre1")
                    Cbo_GroupBy.Items.Add("CostCentre2")
                    Cbo_GroupBy.Items.Add("CostCentre3")
                ElseIf Ary_ListOfCC.Count = 3 Then
                    Cbo_DB_SelectFld.Items.Add("Date")

                    Chk_SummarisedOn.Items.Add("Debit")
                    Chk_SummarisedOn.Items.Add("Credit")
                    Chk_SummarisedOn.Items.Add("Debit1")
                    Chk_SummarisedOn.Items.Add("Credit1")
                    Chk_SummarisedOn.Items.Add("Debit2")
                    Chk_SummarisedOn.Items.Add("Credit2")
                    Chk_SummarisedOn.Items.Add("Debit3")
                    Chk_SummarisedOn.Items.Add("Credit3")

                    Cbo_GroupBy.Items.Add("Please select group by field")
                    Cbo_GroupBy.Items.Add("LedgerName")
                    Cbo_GroupBy.Items.Add("CostCentre1")
                    Cbo_GroupBy.Items.Add("CostCentre2")
                    Cbo_GroupBy.Items.Add("CostCentre3")
                ElseIf Ary_ListOfCC.Count = 2 Then
                    Cbo_DB_SelectFld.Items.Add("Date")

                    Chk_SummarisedOn.Items.Add("Debit")
                    Chk_SummarisedOn.Items.Add("Credit")
                    Chk_SummarisedOn.Items.Add("Debit1")
                    Chk_SummarisedOn.Items.Add("Credit1")
                    Chk_SummarisedOn.Items.Add("Debit2")
                    Chk_SummarisedOn.Items.Add("Credit2")

                    Cbo_GroupBy.Items.Add("Please select group by field")
                    Cbo_GroupBy.Items.Add("LedgerName")
                    Cbo_GroupBy.Items.Add("CostCentre1")
                    Cbo_GroupBy.Items.Add("CostCentre2")
                ElseIf Ary_ListOfCC.Count = 1 Then
                    Cbo_DB_SelectFld.Items.Add("Date")

                    Chk_SummarisedOn.Items.Add("Debit")
                    Chk_SummarisedOn.Items.Add("Credit")
                    Chk_SummarisedOn.Items.Add("Debit1")
                    Chk_SummarisedOn.Items.Add("Credit1")

                    Cbo_GroupBy.Items.Add("Please select group by field")
                    Cbo_GroupBy.Items.Add("LedgerName")
                    Cbo_GroupBy.Items.Add("CostCentre1")
                End If
            End If
        ElseIf Rb_InFlowStatement.Checked = True Then
            ' Inflow alone: only Credit-side fields, matching the inflow-only tables of the layout
            ' handlers.
            Cbo_DB_SelectFld.Items.Clear()
            Chk_SummarisedOn.Items.Clear()
            Cbo_GroupBy.Items.Clear()
            If Rb_Column_Wise.Checked = True Then
                Cbo_DB_SelectFld.Items.Add("Date")

                Chk_SummarisedOn.Items.Add("Credit")
                Chk_SummarisedOn.Items.Add("CC_Credit")

                Cbo_GroupBy.Items.Add("Please select group by field")
                Cbo_GroupBy.Items.Add("LedgerName")
                Cbo_GroupBy.Items.Add("Category")
                Cbo_GroupBy.Items.Add("CostCentre")
            ElseIf Rb_Row_Wise.Checked = True Then
                If Ary_ListOfCC.Count >= 4 Then
                    Cbo_DB_SelectFld.Items.Add("Date")

                    Chk_SummarisedOn.Items.Add("Credit")
                    Chk_SummarisedOn.Items.Add("Credit1")
                    Chk_SummarisedOn.Items.Add("Credit2")
                    Chk_SummarisedOn.Items.Add("Credit3")

                    Cbo_GroupBy.Items.Add("Please select group by field")
                    Cbo_GroupBy.Items.Add("LedgerName")
                    Cbo_GroupBy.Items.Add("CostCentre1")
                    Cbo_GroupBy.Items.Add("CostCentre2")
                    Cbo_GroupBy.Items.Add("CostCentre3")
                ElseIf Ary_ListOfCC.Count = 3 Then
                    Cbo_DB_SelectFld.Items.Add("Date")

                    Chk_SummarisedOn.Items.Add("Credit")
                    Chk_SummarisedOn.Items.Add("Credit1")
                    Chk_SummarisedOn.Items.Add("Credit2")
                    Chk_SummarisedOn.Items.Add("Credit3")

                    Cbo_GroupBy.Items.Add("Please select group by field")
                    Cbo_GroupBy.Items.Add("LedgerName")
                    Cbo_GroupBy.Items.Add("CostCentre1")
                    Cbo_GroupBy.Items.Add("CostCentre2")
                    Cbo_GroupBy.Items.Add("CostCentre3")
                ElseIf Ary_ListOfCC.Count = 2 Then
                    Cbo_DB_SelectFld.Items.Add("Date")

                    Chk_SummarisedOn.Items.Add("Credit")
                    Chk_SummarisedOn.Items.Add("Credit1")
                    Chk_SummarisedOn.Items.Add("Credit2")

                    Cbo_GroupBy.Items.Add("Please select group by field")
                    Cbo_GroupBy.Items.Add("LedgerName")
                    Cbo_GroupBy.Items.Add("CostCentre1")
                    Cbo_GroupBy.Items.Add("CostCentre2")
                ElseIf Ary_ListOfCC.Count = 1 Then
                    Cbo_DB_SelectFld.Items.Add("Date")

                    Chk_SummarisedOn.Items.Add("Credit")
                    Chk_SummarisedOn.Items.Add("Credit1")

                    Cbo_GroupBy.Items.Add("Please select group by field")
                    Cbo_GroupBy.Items.Add("LedgerName")
                    Cbo_GroupBy.Items.Add("CostCentre1")
                End If
            End If
        ElseIf Rb_OutFlow_Statement.Checked = True Then
            ' Outflow alone: reached when this handler fires because inflow was just unchecked.
            Cbo_DB_SelectFld.Items.Clear()
            Chk_SummarisedOn.Items.Clear()
            Cbo_GroupBy.Items.Clear()
            If Rb_Column_Wise.Checked = True Then
                Cbo_DB_SelectFld.Items.Add("Date")

                Chk_SummarisedOn.Items.Add("Debit")
                Chk_SummarisedOn.Items.Add("CC_Debit")

                Cbo_GroupBy.Items.Add("Please select group by field")
                Cbo_GroupBy.Items.Add("LedgerName")
                Cbo_GroupBy.Items.Add("Category")
                Cbo_GroupBy.Items.Add("CostCentre")
            ElseIf Rb_Row_Wise.Checked = True Then
                If Ary_ListOfCC.Count >= 4 Then
                    Cbo_DB_SelectFld.Items.Add("Date")

                    Chk_SummarisedOn.Items.Add("Debit")
                    Chk_SummarisedOn.Items.Add("Debit1")
                    Chk_SummarisedOn.Items.Add("Debit2")
                    Chk_SummarisedOn.Items.Add("Debit3")

                    Cbo_GroupBy.Items.Add("Please select group by field")
                    Cbo_GroupBy.Items.Add("LedgerName")
                    Cbo_GroupBy.Items.Add("CostCentre1")
                    Cbo_GroupBy.Items.Add("CostCentre2")
                    Cbo_GroupBy.Items.Add("CostCentre3")
                ElseIf Ary_ListOfCC.Count = 3 Then
                    Cbo_DB_SelectFld.Items.Add("Date")

                    Chk_SummarisedOn.Items.Add("Debit")
                    Chk_SummarisedOn.Items.Add("Debit1")
                    Chk_SummarisedOn.Items.Add("Debit2")
                    Chk_SummarisedOn.Items.Add("Debit3")

                    Cbo_GroupBy.Items.Add("Please select group by field")
                    Cbo_GroupBy.Items.Add("LedgerName")
                    Cbo_GroupBy.Items.Add("CostCentre1")
                    Cbo_GroupBy.Items.Add("CostCentre2")
                    Cbo_GroupBy.Items.Add("CostCentre3")
                ElseIf Ary_ListOfCC.Count = 2 Then
                    Cbo_DB_SelectFld.Items.Add("Date")

                    Chk_SummarisedOn.Items.Add("Debit")
                    Chk_SummarisedOn.Items.Add("Debit1")
                    Chk_SummarisedOn.Items.Add("Debit2")

                    Cbo_GroupBy.Items.Add("Please select group by field")
                    Cbo_GroupBy.Items.Add("LedgerName")
                    Cbo_GroupBy.Items.Add("CostCentre1")
                    Cbo_GroupBy.Items.Add("CostCentre2")
                ElseIf Ary_ListOfCC.Count = 1 Then
                    Cbo_DB_SelectFld.Items.Add("Date")

                    Chk_SummarisedOn.Items.Add("Debit")
                    Chk_SummarisedOn.Items.Add("Debit1")

                    Cbo_GroupBy.Items.Add("Please select group by field")
                    Cbo_GroupBy.Items.Add("LedgerName")
                    Cbo_GroupBy.Items.Add("CostCentre1")
                End If
            End If
        End If

        ' If neither statement is checked, no branch clears the lists, so they keep their previous
        ' contents and index 0 is simply reselected; an empty list makes these assignments throw,
        ' and the exception is swallowed.
        Try
            Cbo_DB_SelectFld.SelectedIndex = 0
            Cbo_GroupBy.SelectedIndex = 0
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Mirror of the inflow handler for the outflow button. The outflow-only branch is tested
    ''' before the inflow-only one, but the branches exclude each other, so the lists come out the
    ''' same as those built by the inflow handler for the same button states.
    ''' </summary>
    Private Sub Rb_OutFlow_Statement_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_OutFlow_Statement.CheckedChanged
        ' Both statements checked: the full Debit and Credit tables, column-wise or by category
        ' count.
        If Rb_InFlowStatement.Checked = True And Rb_OutFlow_Statement.Checked = True Then
            Cbo_DB_SelectFld.Items.Clear()
            Chk_SummarisedOn.Items.Clear()
            Cbo_GroupBy.Items.Clear()
            If Rb_Column_Wise.Checked = True Then
                Cbo_DB_SelectFld.Items.Add("Date")

                Chk_SummarisedOn.Items.Add("Debit")
                Chk_SummarisedOn.Items.Add("Credit")
                Chk_SummarisedOn.Items.Add("CC_Debit")
                Chk_SummarisedOn.Items.Add("CC_Credit")

                Cbo_GroupBy.Items.Add("Please select group by field")
                Cbo_GroupBy.Items.Add("LedgerName")
                Cbo_GroupBy.Items.Add("Category")
                Cbo_GroupBy.Items.Add("CostCentre")
            ElseIf Rb_Row_Wise.Checked = True Then
                If Ary_ListOfCC.Count >= 4 Then
                    Cbo_DB_SelectFld.Items.Add("Date")

                    Chk_SummarisedOn.Items.Add("Debit")
                    Chk_SummarisedOn.Items.Add("Credit")
                    Chk_SummarisedOn.Items.Add("Debit1")
                    Chk_SummarisedOn.Items.Add("Credit1")
                    Chk_SummarisedOn.Items.Add("Debit2")
                    Chk_SummarisedOn.Items.Add("Credit2")
                    Chk_SummarisedOn.Items.Add("Debit3")
                    Chk_SummarisedOn.Items.Add("Credit3")

                    Cbo_GroupBy.Items.Add("Please select group by field")
                    Cbo_GroupBy.Items.Add("LedgerName")
                    Cbo_GroupBy.Items.Add("CostCentre1")
                    Cbo_GroupBy.Items.Add("CostCentre2")
                    Cbo_GroupBy.Items.Add("CostCentre3")
                ElseIf Ary_ListOfCC.Count = 3 Then
                    Cbo_DB_SelectFld.Items.Add("Date")

                    Chk_SummarisedOn.Items.Add("Debit")
                    Chk_SummarisedOn.Items.Add("Credit")
                    Chk_SummarisedOn.Items.Add("Debit1")
                    Chk_SummarisedOn.Items.Add("Credit1")
                    Chk_SummarisedOn.Items.Add("Debit2")
                    Chk_SummarisedOn.Items.Add("Credit2")
                    Chk_SummarisedOn.Items.Add("Debit3")
                    Chk_SummarisedOn.Items.Add("Credit3")

                    Cbo_GroupBy.Items.Add("Please select group by field")
                    Cbo_GroupBy.Items.Add("LedgerName")
                    Cbo_GroupBy.Items.Add("CostCentre1")
                    Cbo_GroupBy.Items.Add("CostCentre2")
                    Cbo_GroupBy.Items.Add("CostCentre3")
                ElseIf Ary_ListOfCC.Count = 2 Then
                    Cbo_DB_SelectFld.Items.Add("Date")

                    Chk_SummarisedOn.Items.Add("Debit")
                    Chk_SummarisedOn.Items.Add("Credit")
                    Chk_SummarisedOn.Items.Add("Debit1")
                    Chk_SummarisedOn.Items.Add("Credit1")
                    Chk_SummarisedOn.Items.Add("Debit2")
                    Chk_SummarisedOn.Items.Add("Credit2")

                    Cbo_GroupBy.Items.Add("Please select group by field")
                    Cbo_GroupBy.Items.Add("LedgerName")
                    Cbo_GroupBy.Items.Add("CostCentre1")
                    Cbo_GroupBy.Items.Add("CostCentre2")
                ElseIf Ary_ListOfCC.Count = 1 Then
                    Cbo_DB_SelectFld.Items.Add("Date")

                    Chk_SummarisedOn.Items.Add("Debit")
                    Chk_SummarisedOn.Items.Add("Credit")
                    Chk_SummarisedOn.Items.Add("Debit1")
                    Chk_SummarisedOn.Items.Add("Credit1")

                    Cbo_GroupBy.Items.Add("Please select group by field")
                    Cbo_GroupBy.Items.Add("LedgerName")
                    Cbo_GroupBy.Items.Add("CostCentre1")
                End If
            End If
        ElseIf Rb_OutFlow_Statement.Checked = True Then
            ' Outflow alone: Debit-side fields only, e.g. 3 categories give Debit to Debit3 and
            ' CostCentre1 to CostCentre3.
            Cbo_DB_SelectFld.Items.Clear()
            Chk_SummarisedOn.Items.Clear()
            Cbo_GroupBy.Items.Clear()
            If Rb_Column_Wise.Checked = True Then
                Cbo_DB_SelectFld.Items.Add("Date")

                Chk_SummarisedOn.Items.Add("Debit")
                Chk_SummarisedOn.Items.Add("CC_Debit")

                Cbo_GroupBy.Items.Add("Please select group by field")
                Cbo_GroupBy.Items.Add("LedgerName")
                Cbo_GroupBy.Items.Add("Category")
                Cbo_GroupBy.Items.Add("CostCentre")
            ElseIf Rb_Row_Wise.Checked = True Then
                If Ary_ListOfCC.Count >= 4 Then
                    Cbo_DB_SelectFld.Items.Add("Date")

                    Chk_SummarisedOn.Items.Add("Debit")
                    Chk_SummarisedOn.Items.Add("Debit1")
                    Chk_SummarisedOn.Items.Add("Debit2")
                    Chk_SummarisedOn.Items.Add("Debit3")

                    Cbo_GroupBy.Items.Add("Please select group by field")
                    Cbo_GroupBy.Items.Add("LedgerName")
                    Cbo_GroupBy.Items.Add("CostCentre1")
                    Cbo_GroupBy.Items.Add("CostCentre2")
                    Cbo_GroupBy.Items.Add("CostCentre3")
                ElseIf Ary_ListOfCC.Count = 3 Then
                    Cbo_DB_SelectFld.Items.Add("Date")

                    Chk_SummarisedOn.Items.Add("Debit")
                    Chk_SummarisedOn.Items.Add("Debit1")
                    Chk_SummarisedOn.Items.Add("Debit2")
                    Chk_SummarisedOn.Items.Add("Debit3")

                    Cbo_GroupBy.Items.Add("Please select group by field")
                    Cbo_GroupBy.Items.Add("LedgerName")
                    Cbo_GroupBy.Items.Add("CostCentre1")
                    Cbo_GroupBy.Items.Add("CostCentre2")
                    Cbo_GroupBy.Items.Add("CostCentre3")
                ElseIf Ary_ListOfCC.Count = 2 Then
                    Cbo_DB_SelectFld.Items.Add("Date")

                    Chk_SummarisedOn.Items.Add("Debit")
                    Chk_SummarisedOn.Items.Add("Debit1")
                    Chk_SummarisedOn.Items.Add("Debit2")

                    Cbo_GroupBy.Items.Add("Please select group by field")
                    Cbo_GroupBy.Items.Add("LedgerName")
                    Cbo_GroupBy.Items.Add("CostCentre1")
                    Cbo_GroupBy.Items.Add("CostCentre2")
                ElseIf Ary_ListOfCC.Count = 1 Then
                    Cbo_DB_SelectFld.Items.Add("Date")

                    Chk_SummarisedOn.Items.Add("Debit")
                    Chk_SummarisedOn.Items.Add("Debit1")

                    Cbo_GroupBy.Items.Add("Please select group by field")
                    Cbo_GroupBy.Items.Add("LedgerName")
                    Cbo_GroupBy.Items.Add("CostCentre1")
                End If
            End If
        ElseIf Rb_InFlowStatement.Checked = True Then
            ' Inflow alone: reached when outflow has just been unchecked while inflow stays
            ' checked.
            Cbo_DB_SelectFld.Items.Clear()
            Chk_SummarisedOn.Items.Clear()
            Cbo_GroupBy.Items.Clear()
            If Rb_Column_Wise.Checked = True Then
                Cbo_DB_SelectFld.Items.Add("Date")

                Chk_SummarisedOn.Items.Add("Credit")
                Chk_SummarisedOn.Items.Add("CC_Credit")

                Cbo_GroupBy.Items.Add("Please select group by field")
                Cbo_GroupBy.Items.Add("LedgerName")
                Cbo_GroupBy.Items.Add("Category")
                Cbo_GroupBy.Items.Add("CostCentre")
            ElseIf Rb_Row_Wise.Checked = True Then
                If Ary_ListOfCC.Count >= 4 Then
                    Cbo_DB_SelectFld.Items.Add("Date")

                    Chk_SummarisedOn.Items.Add("Credit")
                    Chk_SummarisedOn.Items.Add("Credit1")
                    Chk_SummarisedOn.Items.Add("Credit2")
                    Chk_SummarisedOn.Items.Add("Credit3")

                    Cbo_GroupBy.Items.Add("Please select group by field")
                    Cbo_GroupBy.Items.Add("LedgerName")
                    Cbo_GroupBy.Items.Add("CostCentre1")
                    Cbo_GroupBy.Items.Add("CostCentre2")
                    Cbo_GroupBy.Items.Add("CostCentre3")
                ElseIf Ary_ListOfCC.Count = 3 Then
                    Cbo_DB_SelectFld.Items.Add("Date")

                    Chk_SummarisedOn.Items.Add("Credit")
                    Chk_SummarisedOn.Items.Add("Credit1")
                    Chk_SummarisedOn.Items.Add("Credit2")
                    Chk_SummarisedOn.Items.Add("Credit3")

                    Cbo_GroupBy.Items.Add("Please select group by field")
                    Cbo_GroupBy.Items.Add("LedgerName")
                    Cbo_GroupBy.Items.Add("CostCentre1")
                    Cbo_GroupBy.Items.Add("CostCentre2")
                    Cbo_GroupBy.Items.Add("CostCentre3")
                ElseIf Ary_ListOfCC.Count = 2 Then
                    Cbo_DB_SelectFld.Items.Add("Date")

                    Chk_SummarisedOn.Items.Add("Credit")
                    Chk_SummarisedOn.Items.Add("Credit1")
                    Chk_SummarisedOn.Items.Add("Credit2")

                    Cbo_GroupBy.Items.Add("Please select group by field")
                    Cbo_GroupBy.Items.Add("LedgerName")
                    Cbo_GroupBy.Items.Add("CostCentre1")
                    Cbo_GroupBy.Items.Add("CostCentre2")
                ElseIf Ary_ListOfCC.Count = 1 Then
                    Cbo_DB_SelectFld.Items.Add("Date")

                    Chk_SummarisedOn.Items.Add("Credit")
                    Chk_SummarisedOn.Items.Add("Credit1")

                    Cbo_GroupBy.Items.Add("Please select group by field")
                    Cbo_GroupBy.Items.Add("LedgerName")
                    Cbo_GroupBy.Items.Add("CostCentre1")
                End If
            End If
        End If

        ' Selects "Date" and the group-by placeholder after every rebuild, so a field chosen
        ' before the rebuild is not kept.
        Try
            Cbo_DB_SelectFld.SelectedIndex = 0
            Cbo_GroupBy.SelectedIndex = 0
        Catch ex As Exception

        End Try
    End Sub
End Class
