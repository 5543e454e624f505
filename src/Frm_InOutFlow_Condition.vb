' Collects the options for an inflow and outflow statement and writes them to variables outside
' the form when OK is pressed. On load it resets the save location and file name, checks both
' statement options, fills three combo boxes with a default field set and reads the cost category
' names over ODBC. Checking Row-Wise, Column-Wise, Details or Summary, or toggling either
' statement option, clears the three lists and refills them from a fixed table of field names. For
' Row-Wise, that table also depends on how many cost categories were read. OK copies the layout,
' display option, folder, statement mode, chosen field names and workbook name, then closes the
' form; Cancel closes it without copying anything.
Imports System.Data.Odbc
''' <summary>
''' Every option handler reads all current check states fresh instead of tracking which option
''' changed, so the lists always reflect the state seen by whichever handler ran last.
''' </summary>
Public Class Frm_InOutFlow_Condition
    ''' <summary>
    ''' Holds one first-column value per row returned by the cost category query. Only its Count is
    ''' read in this class. The Count sets how many numbered row-wise fields each list gets, up to
    ''' three, and a Count above four triggers the proceed prompt on OK. The list is empty until
    ''' ListOfCostCategory runs near the end of Load.
    ''' </summary>
    Dim Ary_ListOfCC As New ArrayList
    Dim Ary_Count_CC As New ArrayList

    ''' <summary>
    ''' Runs once when the form loads. The outer Try swallows any exception, so a failure in one
    ''' step silently skips the remaining steps, including the cost category read, which would leave
    ''' Ary_ListOfCC empty.
    ''' </summary>
    Private Sub Frm_InOutFlow_Condition_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Both are reset here, so if OK never reaches the points that assign them, or the form
            ' is cancelled, they stay Nothing rather than keeping any value left in these
            ' variables.
            DB_SaveLocation = Nothing
            DB_FileName = Nothing
            Stylize(Me)
            Rb_InFlowStatement.Checked = True
            Rb_OutFlow_Statement.Checked = True

            ' The lists are cleared and refilled after the check states are set, so whatever the
            ' statement handlers added in response to the two lines above is replaced.
            Cbo_DB_SelectFld.Items.Clear()
            Cbo_DB_SummarizedOn.Items.Clear()
            Cbo_DB_SummarizedOnSec.Items.Clear()

            ' These fixed items match what the handlers produce for Details with both statements
            ' checked: LedgerName as the field, with Credit and Debit as the two amount fields.
            Cbo_DB_SelectFld.Items.Add("LedgerName")
            Cbo_DB_SummarizedOn.Items.Add("Credit")
            Cbo_DB_SummarizedOnSec.Items.Add("Debit")

            ' Each list holds exactly one item at this point, so index 0 is valid and none of
            ' these assignments can throw.
            Cbo_DB_SelectFld.SelectedIndex = 0
            Cbo_DB_SummarizedOn.SelectedIndex = 0
            Cbo_DB_SummarizedOnSec.SelectedIndex = 0

            ' Called last, so any handler fired earlier in Load saw an empty category list; the
            ' count only affects lists built by later option changes. ListOfCostCategory catches
            ' its own failures, so an ODBC error does not reach the Catch below.
            ListOfCostCategory()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Closes without writing any result; DB_SaveLocation and DB_FileName keep the Nothing set in
    ''' Load.
    ''' </summary>
    Private Sub Btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Copies the choices in a fixed order: layout, display option, save folder, statement mode,
    ''' then field names and workbook name, and finally closes the form. The only early exit is
    ''' answering No to the allocation prompt, which leaves the form open with the layout already
    ''' written.
    ''' </summary>
    Private Sub Btn_Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Ok.Click
        Try
            If Rb_Row_Wise.Checked = True Then
                ' Written before the prompt below, so a No answer still leaves DB_DisplayResults
                ' as "Row-Wise".
                DB_DisplayResults = "Row-Wise"
                'CostCentre
                If Ary_ListOfCC.Count > 4 Then
                    ' The prompt appears only when more than four categories were read, for
                    ' example five or more, and only for these two exact window titles. With
                    ' exactly four categories, or with any other title, OK proceeds without
                    ' asking.
                    If Me.Text = "Day Book - Cost Centre" Then
                        ' The Yes branch is empty, so a Yes answer falls through to the remaining
                        ' steps.
                        Dim result As Object = MessageBox.Show("Only Max. of 4 Cost centre allocation will be displayed in additional columns. Do you want to proceed? " & vbNewLine & " Click ""Yes"" to proceed." & vbNewLine & " Click ""No"" to exit.", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                        If result = DialogResult.Yes Then
                        ElseIf result = DialogResult.No Then
                            ' Leaves the handler before the folder prompt and the field copying,
                            ' so the form stays open and the user can change options.
                            Exit Sub
                        End If
                    ElseIf Me.Text = "Day Book - Bill-wise" Then
                        ' Same Yes or No handling as above, with wording for the bill-wise title;
                        ' it uses the same more-than-four test on the count.
                        Dim result As Object = MessageBox.Show("Only Max. of 3 Bill-wise allocation will be displayed in additional columns. Do you want to proceed? " & vbNewLine & " Click ""Yes"" to proceed." & vbNewLine & " Click ""No"" to exit.", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                        If result = DialogResult.Yes Then
                        ElseIf result = DialogResult.No Then
                            Exit Sub
                        End If
                    End If
                End If
            ElseIf Rb_Column_Wise.Checked = True Then
                ' If neither layout option is checked, no branch runs and DB_DisplayResults is
                ' left unchanged.
                DB_DisplayResults = "Column-Wise"
            End If

            ' As with the layout, no branch matches when neither option is checked, and
            ' DB_DisplayOptions keeps its previous value.
            If Rb_Details.Checked = True Then
                DB_DisplayOptions = "Details"
            ElseIf Rb_Summary.Checked = True Then
                DB_DisplayOptions = "Summary"
            End If

            ' The folder prompt is skipped only when DB_TabPages is exactly "Month-Wise";
            ' DB_SaveLocation then keeps the Nothing set in Load.
            If DB_TabPages = "Month-Wise" Then
            Else
                ' Cancelling the folder dialog does not stop OK. The field copy and Close still
                ' run, with DB_SaveLocation left at Nothing.
                If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    DB_SaveLocation = FolderBrowserDialog1.SelectedPath
                End If
            End If

            ' "Both" needs the two checks together. One check alone gives "One", and so does
            ' having neither checked.
            If Rb_InFlowStatement.Checked = True And Rb_OutFlow_Statement.Checked = True Then
                InOut_Statement = "Both"
            Else
                InOut_Statement = "One"
            End If

            'InOut_Statement
            Try
                ' Cleared first, so a failure partway through the reads below leaves Nothing
                ' rather than a value left over in these variables.
                DB_FirstFld = Nothing
                DB_SecondFld = Nothing

                ' SelectedItem is Nothing when a list is empty, as in row-wise with no cost
                ' categories. ToString then throws and the inner Catch swallows
                ' it. DB_FileName is not set, and the dialog still closes.
                DB_FirstFld = Cbo_DB_SelectFld.SelectedItem.ToString
                ' In single-statement mode this is the only amount field. For example, outflow
                ' alone with Details gives DB_SecondFld = "Debit".
                DB_SecondFld = Cbo_DB_SummarizedOn.SelectedItem.ToString

                ' Worked example with Details and both statements: "Credit" & "," & "Debit" & ","
                ' gives "Credit,Debit,".
                If InOut_Statement = "Both" Then
                    DB_SecondFld = DB_SecondFld & "," & Cbo_DB_SummarizedOnSec.SelectedItem.ToString & ","
                    ' TrimEnd removes the trailing comma, giving "Credit,Debit". With row-wise
                    ' Summary and the first items selected, the result is "Credit1,Debit1".
                    DB_SecondFld = DB_SecondFld.TrimEnd(","c)
                End If

                ' Reached only when all the reads above succeed. Trim removes leading and trailing
                ' spaces, so a blank text box gives an empty string rather than Nothing.
                DB_FileName = Trim(Txt_WorkbookName.Text)
            Catch ex As Exception

            End Try
            ' Placed after the inner Catch, so the form closes whether or not the field reads
            ' succeeded.
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Fills Ary_ListOfCC with the names from the CostCategory collection over ODBC. Any failure,
    ''' such as a missing DSN, a refused connection or a query error, is shown to the user and
    ''' leaves the list empty.
    ''' </summary>
    Private Sub ListOfCostCategory()
        ' Cleared up front, so calling this again replaces the list instead of appending the same
        ' names a second time.
        Ary_ListOfCC.Clear()
        Try
            ' This first instance has no connection string. It stays in use only if the process is
            ' neither 32-bit nor 64-bit or the constructor below throws; Open then fails on it and
            ' the outer Catch reports the error.
            Dim con_Co As New OdbcConnection
            Dim DT_Cost As New DataTable
            Dim Str_Qry As String


            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN picked
                ' must be registered for the same bitness as the running process.
                If IntPtr.Size = 4 Then
                    ' Both connection strings point at port 9000 on the local machine; only the
                    ' DSN name differs between the two branches.
                    con_Co = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    con_Co = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            Str_Qry = ""
            ' Only the first column of the result is read below, so any change to this query must
            ' keep the name column first.
            Str_Qry = "Select $Name From CostCategory"
            ' Open sits outside the Try/Finally, so if it throws the Finally is not entered and
            ' control goes straight to the outer Catch.
            con_Co.Open()
            Try
                ' The adapter runs the query on the connection already opened above and loads
                ' every returned row into DT_Cost.
                Dim da As New OdbcDataAdapter(Str_Qry, con_Co)
                da.Fill(DT_Cost)
            Finally
                ' The Finally closes and disposes the connection whether Fill succeeds or throws;
                ' a Fill error then continues to the outer Catch.
                con_Co.Close()
                con_Co.Dispose()
            End Try

            ' Rows are read after the connection is closed, because the DataTable keeps the filled
            ' rows itself. Each row adds its first-column value as an Object, with no conversion
            ' to a string, and this form uses only the resulting Count.
            For Each row As DataRow In DT_Cost.Rows
                Ary_ListOfCC.Add(row(0))
            Next
        Catch ex As Exception
            ' Shown as an information message, and the form keeps working. The row-wise branches
            ' then find a count of 0 and leave the lists empty.
            MessageBox.Show("Cost categories could not be read. Row-Wise fields will not be available." & vbNewLine & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the three lists for the column-wise layout, where the items never depend on the
    ''' cost category count. Details offers LedgerName, and Summary offers a single CostCentre with
    ''' CC_Credit and CC_Debit.
    ''' </summary>
    Private Sub Rb_Column_Wise_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rb_Column_Wise.CheckedChanged
        ' CheckedChanged also fires when the option is unchecked; this test makes only the newly
        ' checked option rebuild the lists.
        If Rb_Column_Wise.Checked = True Then
            ' All three lists are cleared even when only two are refilled, so SummarizedOnSec ends
            ' up empty in single-statement mode.
            Cbo_DB_SelectFld.Items.Clear()
            Cbo_DB_SummarizedOn.Items.Clear()
            Cbo_DB_SummarizedOnSec.Items.Clear()
            Try
                ' With both statements, all three lists are filled: the credit amount goes to
                ' SummarizedOn and the debit amount to SummarizedOnSec.
                If Rb_InFlowStatement.Checked = True And Rb_OutFlow_Statement.Checked = True Then
                    ' If neither Details nor Summary is checked, none of the inner branches runs
                    ' and the lists stay empty.
                    If Rb_Details.Checked = True Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Credit")
                        Cbo_DB_SummarizedOnSec.Items.Add("Debit")
                    ElseIf Rb_Summary.Checked = True Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre")
                        Cbo_DB_SummarizedOn.Items.Add("CC_Credit")
                        Cbo_DB_SummarizedOnSec.Items.Add("CC_Debit")
                    End If
                ElseIf Rb_InFlowStatement.Checked = True Then
                    ' Inflow alone offers only credit amounts, placed in SummarizedOn.
                    If Rb_Details.Checked = True Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Credit")

                    ElseIf Rb_Summary.Checked = True Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre")
                        Cbo_DB_SummarizedOn.Items.Add("CC_Credit")

                    End If
                ElseIf Rb_OutFlow_Statement.Checked = True Then
                    ' Outflow alone puts the debit amount into SummarizedOn, not SummarizedOnSec,
                    ' so on OK DB_SecondFld carries the debit name.
                    If Rb_Details.Checked = True Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Debit")


                    ElseIf Rb_Summary.Checked = True Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre")
                        Cbo_DB_SummarizedOn.Items.Add("CC_Debit")


                    End If
                End If
            Catch ex As Exception

            End Try

            ' Setting SelectedIndex to 0 on an empty list throws ArgumentOutOfRangeException. The
            ' assignments run in order, so in single-statement mode the first two succeed and only
            ' the third, on the empty SummarizedOnSec, is cut short by the Catch.
            Try
                Cbo_DB_SelectFld.SelectedIndex = 0
                Cbo_DB_SummarizedOn.SelectedIndex = 0
                Cbo_DB_SummarizedOnSec.SelectedIndex = 0
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the lists when Row-Wise becomes checked, and here the items depend on the cost
    ''' category count. With 1 category the numbered fields run to 1, with 2 they run to 2, and with
    ''' 3 or more they run to 3. With 0 categories no branch matches and all lists stay
    ''' empty, for Details as well.
    ''' </summary>
    Private Sub Rb_Row_Wise_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rb_Row_Wise.CheckedChanged
        If Rb_Row_Wise.Checked = True Then
            ' Cleared before the count test, so with no categories the lists end up empty rather
            ' than keeping the column-wise items.
            Cbo_DB_SelectFld.Items.Clear()
            Cbo_DB_SummarizedOn.Items.Clear()
            Cbo_DB_SummarizedOnSec.Items.Clear()
            Try
                ' With both statements, credit names go to SummarizedOn and debit names to
                ' SummarizedOnSec.
                If Rb_InFlowStatement.Checked = True And Rb_OutFlow_Statement.Checked = True Then
                    If Rb_Details.Checked = True Then
                        ' The Details items are the same for any count from 1 up. The count test
                        ' only keeps them empty with no category.
                        If Ary_ListOfCC.Count >= 4 Then
                            Cbo_DB_SelectFld.Items.Add("LedgerName")
                            Cbo_DB_SummarizedOn.Items.Add("Credit")
                            Cbo_DB_SummarizedOnSec.Items.Add("Debit")
                        ElseIf Ary_ListOfCC.Count = 3 Then
                            Cbo_DB_SelectFld.Items.Add("LedgerName")
                            Cbo_DB_SummarizedOn.Items.Add("Credit")
                            Cbo_DB_SummarizedOnSec.Items.Add("Debit")
                        ElseIf Ary_ListOfCC.Count = 2 Then
                            Cbo_DB_SelectFld.Items.Add("LedgerName")
                            Cbo_DB_SummarizedOn.Items.Add("Credit")
                            Cbo_DB_SummarizedOnSec.Items.Add("Debit")
                        ElseIf Ary_ListOfCC.Count = 1 Then
                            Cbo_DB_SelectFld.Items.Add("LedgerName")
                            Cbo_DB_SummarizedOn.Items.Add("Credit")
                            Cbo_DB_SummarizedOnSec.Items.Add("Debit")
                        End If
                    ElseIf Rb_Summary.Checked = True Then
                        ' Four or more categories still give three numbered fields, the same as three.
                        If Ary_ListOfCC.Count >= 4 Then
                            Cbo_DB_SelectFld.Items.Add("CostCentre1")
                            Cbo_DB_SelectFld.Items.Add("CostCentre2")
                            Cbo_DB_SelectFld.Items.Add("CostCentre3")

                            Cbo_DB_SummarizedOn.Items.Add("Credit1")
                            Cbo_DB_SummarizedOn.Items.Add("Credit2")
                            Cbo_DB_SummarizedOn.Items.Add("Credit3")

                            Cbo_DB_SummarizedOnSec.Items.Add("Debit1")
                            Cbo_DB_SummarizedOnSec.Items.Add("Debit2")
                            Cbo_DB_SummarizedOnSec.Items.Add("Debit3")

                        ElseIf Ary_ListOfCC.Count = 3 Then
                            Cbo_DB_SelectFld.Items.Add("CostCentre1")
                            Cbo_DB_SelectFld.Items.Add("CostCentre2")
                            Cbo_DB_SelectFld.Items.Add("CostCentre3")

                            Cbo_DB_SummarizedOn.Items.Add("Credit1")
                            Cbo_DB_SummarizedOn.Items.Add("Credit2")
                            Cbo_DB_SummarizedOn.Items.Add("Credit3")

                            Cbo_DB_SummarizedOnSec.Items.Add("Debit1")
                            Cbo_DB_SummarizedOnSec.Items.Add("Debit2")
                            Cbo_DB_SummarizedOnSec.Items.Add("Debit3")

                        ElseIf Ary_ListOfCC.Count = 2 Then
                            ' Two categories give two entries per list, for example CostCentre1
                            ' and CostCentre2 in SelectFld.
                            Cbo_DB_SelectFld.Items.Add("CostCentre1")
                            Cbo_DB_SelectFld.Items.Add("CostCentre2")

                            Cbo_DB_SummarizedOn.Items.Add("Credit1")
                            Cbo_DB_SummarizedOn.Items.Add("Credit2")

                            Cbo_DB_SummarizedOnSec.Items.Add("Debit1")
                            Cbo_DB_SummarizedOnSec.Items.Add("Debit2")
                        ElseIf Ary_ListOfCC.Count = 1 Then
                            ' One category gives a single numbered entry per list, so the
                            ' selection reset below picks CostCentre1, Credit1 and Debit1.
                            Cbo_DB_SelectFld.Items.Add("CostCentre1")

                            Cbo_DB_SummarizedOn.Items.Add("Credit1")

                            Cbo_DB_SummarizedOnSec.Items.Add("Debit1")

                        End If
                    End If
                ElseIf Rb_InFlowStatement.Checked = True Then
                    ' Inflow alone follows the same count rules, but only SelectFld and
                    ' SummarizedOn are filled, with credit names.
                    If Rb_Details.Checked = True Then
                        If Ary_ListOfCC.Count >= 4 Then
                            Cbo_DB_SelectFld.Items.Add("LedgerName")
                            Cbo_DB_SummarizedOn.Items.Add("Credit")

                        ElseIf Ary_ListOfCC.Count = 3 Then
                            Cbo_DB_SelectFld.Items.Add("LedgerName")
                            Cbo_DB_SummarizedOn.Items.Add("Credit")

                        ElseIf Ary_ListOfCC.Count = 2 Then
                            Cbo_DB_SelectFld.Items.Add("LedgerName")
                            Cbo_DB_SummarizedOn.Items.Add("Credit")

                        ElseIf Ary_ListOfCC.Count = 1 Then
                            Cbo_DB_SelectFld.Items.Add("LedgerName")
                            Cbo_DB_SummarizedOn.Items.Add("Credit")

                        End If
                    ElseIf Rb_Summary.Checked = True Then
                        If Ary_ListOfCC.Count >= 4 Then
                            Cbo_DB_SelectFld.Items.Add("CostCentre1")
                            Cbo_DB_SelectFld.Items.Add("CostCentre2")
                            Cbo_DB_SelectFld.Items.Add("CostCentre3")

                            Cbo_DB_SummarizedOn.Items.Add("Credit1")
                            Cbo_DB_SummarizedOn.Items.Add("Credit2")
                            Cbo_DB_SummarizedOn.Items.Add("Credit3")

                        ElseIf Ary_ListOfCC.Count = 3 Then
                            Cbo_DB_SelectFld.Items.Add("CostCentre1")
                            Cbo_DB_SelectFld.Items.Add("CostCentre2")
                            Cbo_DB_SelectFld.Items.Add("CostCentre3")

                            Cbo_DB_SummarizedOn.Items.Add("Credit1")
                            Cbo_DB_SummarizedOn.Items.Add("Credit2")
                            Cbo_DB_SummarizedOn.Items.Add("Credit3")

                        ElseIf Ary_ListOfCC.Count = 2 Then
                            Cbo_DB_SelectFld.Items.Add("CostCentre1")
                            Cbo_DB_SelectFld.Items.Add("CostCentre2")

                            Cbo_DB_SummarizedOn.Items.Add("Credit1")
                            Cbo_DB_SummarizedOn.Items.Add("Credit2")

                        ElseIf Ary_ListOfCC.Count = 1 Then
                            Cbo_DB_SelectFld.Items.Add("CostCentre1")

                            Cbo_DB_SummarizedOn.Items.Add("Credit1")

                        End If
                    End If
                ElseIf Rb_OutFlow_Statement.Checked = True Then
                    ' Outflow alone puts the debit name in SummarizedOn, so the secondary list
                    ' stays empty.
                    If Rb_Details.Checked = True Then
                        If Ary_ListOfCC.Count >= 4 Then
                            Cbo_DB_SelectFld.Items.Add("LedgerName")
                            Cbo_DB_SummarizedOn.Items.Add("Debit")


                        ElseIf Ary_ListOfCC.Count = 3 Then
                            Cbo_DB_SelectFld.Items.Add("LedgerName")
                            Cbo_DB_SummarizedOn.Items.Add("Debit")


                        ElseIf Ary_ListOfCC.Count = 2 Then
                            Cbo_DB_SelectFld.Items.Add("LedgerName")
                            Cbo_DB_SummarizedOn.Items.Add("Debit")

                        ElseIf Ary_ListOfCC.Count = 1 Then
                            Cbo_DB_SelectFld.Items.Add("LedgerName")
                            Cbo_DB_SummarizedOn.Items.Add("Debit")

                        End If
                    ElseIf Rb_Summary.Checked = True Then
                        ' Row-wise Summary for outflow alone puts Debit1 to Debit3 in
                        ' SummarizedOn, the list OK reads as the only amount field.
                        If Ary_ListOfCC.Count >= 4 Then
                            Cbo_DB_SelectFld.Items.Add("CostCentre1")
                            Cbo_DB_SelectFld.Items.Add("CostCentre2")
                            Cbo_DB_SelectFld.Items.Add("CostCentre3")

                            Cbo_DB_SummarizedOn.Items.Add("Debit1")
                            Cbo_DB_SummarizedOn.Items.Add("Debit2")
                            Cbo_DB_SummarizedOn.Items.Add("Debit3")

                        ElseIf Ary_ListOfCC.Count = 3 Then
                            Cbo_DB_SelectFld.Items.Add("CostCentre1")
                            Cbo_DB_SelectFld.Items.Add("CostCentre2")
                            Cbo_DB_SelectFld.Items.Add("CostCentre3")

                            Cbo_DB_SummarizedOn.Items.Add("Debit1")
                            Cbo_DB_SummarizedOn.Items.Add("Debit2")
                            Cbo_DB_SummarizedOn.Items.Add("Debit3")

                        ElseIf Ary_ListOfCC.Count = 2 Then
                            Cbo_DB_SelectFld.Items.Add("CostCentre1")
                            Cbo_DB_SelectFld.Items.Add("CostCentre2")

                            Cbo_DB_SummarizedOn.Items.Add("Debit1")
                            Cbo_DB_SummarizedOn.Items.Add("Debit2")

                        ElseIf Ary_ListOfCC.Count = 1 Then
                            Cbo_DB_SelectFld.Items.Add("CostCentre1")

                            Cbo_DB_SummarizedOn.Items.Add("Debit1")

                        End If
                    End If
                End If
            Catch ex As Exception

            End Try
            ' With 0 categories all three lists are empty, so the first assignment throws, the
            ' other two are skipped as well, and nothing is selected.
            Try
                Cbo_DB_SelectFld.SelectedIndex = 0
                Cbo_DB_SummarizedOn.SelectedIndex = 0
                Cbo_DB_SummarizedOnSec.SelectedIndex = 0
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Unlike the layout and display handlers, this one has no Checked gate, so it also rebuilds
    ''' the lists when inflow is unchecked.
    ''' </summary>
    Private Sub Rb_InFlowStatement_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rb_InFlowStatement.CheckedChanged
        ' The secondary list and its label are shown only while both statements are checked. That
        ' is the only case in which OK reads SummarizedOnSec.
        If Rb_InFlowStatement.Checked = True And Rb_OutFlow_Statement.Checked = True Then
            Label4.Visible = True
            Cbo_DB_SummarizedOnSec.Visible = True
        Else
            Label4.Visible = False
            Cbo_DB_SummarizedOnSec.Visible = False
        End If

        ' The three branches repeat the layout and display handlers' tables for each statement
        ' combination. A change to the field names here has to be matched in those handlers and in
        ' the outflow handler.
        If Rb_InFlowStatement.Checked = True And Rb_OutFlow_Statement.Checked = True Then
            Cbo_DB_SelectFld.Items.Clear()
            Cbo_DB_SummarizedOn.Items.Clear()
            Cbo_DB_SummarizedOnSec.Items.Clear()
            ' Column-wise items are fixed; row-wise items below depend on the cost category count.
            If Rb_Column_Wise.Checked = True Then
                If Rb_Details.Checked = True Then
                    Cbo_DB_SelectFld.Items.Add("LedgerName")
                    Cbo_DB_SummarizedOn.Items.Add("Credit")
                    Cbo_DB_SummarizedOnSec.Items.Add("Debit")
                ElseIf Rb_Summary.Checked = True Then
                    Cbo_DB_SelectFld.Items.Add("CostCentre")
                    Cbo_DB_SummarizedOn.Items.Add("CC_Credit")
                    Cbo_DB_SummarizedOnSec.Items.Add("CC_Debit")
                End If
            ElseIf Rb_Row_Wise.Checked = True Then
                If Rb_Details.Checked = True Then
                    If Ary_ListOfCC.Count >= 4 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Credit")
                        Cbo_DB_SummarizedOnSec.Items.Add("Debit")
                    ElseIf Ary_ListOfCC.Count = 3 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Credit")
                        Cbo_DB_SummarizedOnSec.Items.Add("Debit")
                    ElseIf Ary_ListOfCC.Count = 2 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Credit")
                        Cbo_DB_SummarizedOnSec.Items.Add("Debit")
                    ElseIf Ary_ListOfCC.Count = 1 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Credit")
                        Cbo_DB_SummarizedOnSec.Items.Add("Debit")
                    End If
                ElseIf Rb_Summary.Checked = True Then
                    If Ary_ListOfCC.Count >= 4 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")
                        Cbo_DB_SelectFld.Items.Add("CostCentre2")
                        Cbo_DB_SelectFld.Items.Add("CostCentre3")

                        Cbo_DB_SummarizedOn.Items.Add("Credit1")
                        Cbo_DB_SummarizedOn.Items.Add("Credit2")
                        Cbo_DB_SummarizedOn.Items.Add("Credit3")

                        Cbo_DB_SummarizedOnSec.Items.Add("Debit1")
                        Cbo_DB_SummarizedOnSec.Items.Add("Debit2")
                        Cbo_DB_SummarizedOnSec.Items.Add("Debit3")

                    ElseIf Ary_ListOfCC.Count = 3 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")
                        Cbo_DB_SelectFld.Items.Add("CostCentre2")
                        Cbo_DB_SelectFld.Items.Add("CostCentre3")

                        Cbo_DB_SummarizedOn.Items.Add("Credit1")
                        Cbo_DB_SummarizedOn.Items.Add("Credit2")
                        Cbo_DB_SummarizedOn.Items.Add("Credit3")

                        Cbo_DB_SummarizedOnSec.Items.Add("Debit1")
                        Cbo_DB_SummarizedOnSec.Items.Add("Debit2")
                        Cbo_DB_SummarizedOnSec.Items.Add("Debit3")

                    ElseIf Ary_ListOfCC.Count = 2 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")
                        Cbo_DB_SelectFld.Items.Add("CostCentre2")

                        Cbo_DB_SummarizedOn.Items.Add("Credit1")
                        Cbo_DB_SummarizedOn.Items.Add("Credit2")

                        Cbo_DB_SummarizedOnSec.Items.Add("Debit1")
                        Cbo_DB_SummarizedOnSec.Items.Add("Debit2")
                    ElseIf Ary_ListOfCC.Count = 1 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")

                        Cbo_DB_SummarizedOn.Items.Add("Credit1")

                        Cbo_DB_SummarizedOnSec.Items.Add("Debit1")

                    End If
                End If
            End If
        ElseIf Rb_InFlowStatement.Checked = True Then
            ' Inflow only: credit names go to SummarizedOn and nothing goes to SummarizedOnSec,
            ' which the visibility test above has just hidden.
            Cbo_DB_SelectFld.Items.Clear()
            Cbo_DB_SummarizedOn.Items.Clear()
            Cbo_DB_SummarizedOnSec.Items.Clear()

            If Rb_Column_Wise.Checked = True Then
                If Rb_Details.Checked = True Then
                    Cbo_DB_SelectFld.Items.Add("LedgerName")
                    Cbo_DB_SummarizedOn.Items.Add("Credit")
                ElseIf Rb_Summary.Checked = True Then
                    Cbo_DB_SelectFld.Items.Add("CostCentre")
                    Cbo_DB_SummarizedOn.Items.Add("CC_Credit")

                End If
            ElseIf Rb_Row_Wise.Checked = True Then
                If Rb_Details.Checked = True Then
                    If Ary_ListOfCC.Count >= 4 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Credit")

                    ElseIf Ary_ListOfCC.Count = 3 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Credit")

                    ElseIf Ary_ListOfCC.Count = 2 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Credit")

                    ElseIf Ary_ListOfCC.Count = 1 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Credit")

                    End If
                ElseIf Rb_Summary.Checked = True Then
                    If Ary_ListOfCC.Count >= 4 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")
                        Cbo_DB_SelectFld.Items.Add("CostCentre2")
                        Cbo_DB_SelectFld.Items.Add("CostCentre3")

                        Cbo_DB_SummarizedOn.Items.Add("Credit1")
                        Cbo_DB_SummarizedOn.Items.Add("Credit2")
                        Cbo_DB_SummarizedOn.Items.Add("Credit3")

                    ElseIf Ary_ListOfCC.Count = 3 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")
                        Cbo_DB_SelectFld.Items.Add("CostCentre2")
                        Cbo_DB_SelectFld.Items.Add("CostCentre3")

                        Cbo_DB_SummarizedOn.Items.Add("Credit1")
                        Cbo_DB_SummarizedOn.Items.Add("Credit2")
                        Cbo_DB_SummarizedOn.Items.Add("Credit3")

                    ElseIf Ary_ListOfCC.Count = 2 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")
                        Cbo_DB_SelectFld.Items.Add("CostCentre2")

                        Cbo_DB_SummarizedOn.Items.Add("Credit1")
                        Cbo_DB_SummarizedOn.Items.Add("Credit2")

                    ElseIf Ary_ListOfCC.Count = 1 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")

                        Cbo_DB_SummarizedOn.Items.Add("Credit1")

                    End If
                End If
            End If
        ElseIf Rb_OutFlow_Statement.Checked = True Then
            ' Outflow only: mirrors the inflow branch, with Debit, CC_Debit or Debit1 to Debit3
            ' placed in SummarizedOn.
            Cbo_DB_SelectFld.Items.Clear()
            Cbo_DB_SummarizedOn.Items.Clear()
            Cbo_DB_SummarizedOnSec.Items.Clear()

            If Rb_Column_Wise.Checked = True Then
                If Rb_Details.Checked = True Then
                    Cbo_DB_SelectFld.Items.Add("LedgerName")
                    Cbo_DB_SummarizedOn.Items.Add("Debit")

                ElseIf Rb_Summary.Checked = True Then
                    Cbo_DB_SelectFld.Items.Add("CostCentre")
                    Cbo_DB_SummarizedOn.Items.Add("CC_Debit")
                End If
            ElseIf Rb_Row_Wise.Checked = True Then
                If Rb_Details.Checked = True Then
                    If Ary_ListOfCC.Count >= 4 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Debit")
                    ElseIf Ary_ListOfCC.Count = 3 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Debit")
                    ElseIf Ary_ListOfCC.Count = 2 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Debit")
                    ElseIf Ary_ListOfCC.Count = 1 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Debit")
                    End If

                ElseIf Rb_Summary.Checked = True Then
                    If Ary_ListOfCC.Count >= 4 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")
                        Cbo_DB_SelectFld.Items.Add("CostCentre2")
                        Cbo_DB_SelectFld.Items.Add("CostCentre3")

                        Cbo_DB_SummarizedOn.Items.Add("Debit1")
                        Cbo_DB_SummarizedOn.Items.Add("Debit2")
                        Cbo_DB_SummarizedOn.Items.Add("Debit3")

                    ElseIf Ary_ListOfCC.Count = 3 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")
                        Cbo_DB_SelectFld.Items.Add("CostCentre2")
                        Cbo_DB_SelectFld.Items.Add("CostCentre3")

                        Cbo_DB_SummarizedOn.Items.Add("Debit1")
                        Cbo_DB_SummarizedOn.Items.Add("Debit2")
                        Cbo_DB_SummarizedOn.Items.Add("Debit3")

                    ElseIf Ary_ListOfCC.Count = 2 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")
                        Cbo_DB_SelectFld.Items.Add("CostCentre2")

                        Cbo_DB_SummarizedOn.Items.Add("Debit1")
                        Cbo_DB_SummarizedOn.Items.Add("Debit2")
                    ElseIf Ary_ListOfCC.Count = 1 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")

                        Cbo_DB_SummarizedOn.Items.Add("Debit1")

                    End If
                End If
            End If
        End If
        ' When neither statement is checked, no branch clears the lists. They keep their earlier
        ' items and are only reset to the first entry here.
        Try
            Cbo_DB_SelectFld.SelectedIndex = 0
            Cbo_DB_SummarizedOn.SelectedIndex = 0
            Cbo_DB_SummarizedOnSec.SelectedIndex = 0
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Counterpart of the inflow handler, and it also runs on any change of the outflow check. Its
    ''' single-statement branches test outflow first, but the two conditions exclude each other, so
    ''' the lists come out the same as in the inflow handler.
    ''' </summary>
    Private Sub Rb_OutFlow_Statement_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rb_OutFlow_Statement.CheckedChanged
        If Rb_InFlowStatement.Checked = True And Rb_OutFlow_Statement.Checked = True Then
            Label4.Visible = True
            Cbo_DB_SummarizedOnSec.Visible = True
        Else
            Label4.Visible = False
            Cbo_DB_SummarizedOnSec.Visible = False
        End If

        ' Reached when outflow was just checked while inflow was already checked; the combined
        ' credit and debit items replace the single-statement ones.
        If Rb_InFlowStatement.Checked = True And Rb_OutFlow_Statement.Checked = True Then
            Cbo_DB_SelectFld.Items.Clear()
            Cbo_DB_SummarizedOn.Items.Clear()
            Cbo_DB_SummarizedOnSec.Items.Clear()
            If Rb_Column_Wise.Checked = True Then
                If Rb_Details.Checked = True Then
                    Cbo_DB_SelectFld.Items.Add("LedgerName")
                    Cbo_DB_SummarizedOn.Items.Add("Credit")
                    Cbo_DB_SummarizedOnSec.Items.Add("Debit")
                ElseIf Rb_Summary.Checked = True Then
                    Cbo_DB_SelectFld.Items.Add("CostCentre")
                    Cbo_DB_SummarizedOn.Items.Add("CC_Credit")
                    Cbo_DB_SummarizedOnSec.Items.Add("CC_Debit")
                End If
            ElseIf Rb_Row_Wise.Checked = True Then
                If Rb_Details.Checked = True Then
                    If Ary_ListOfCC.Count >= 4 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Credit")
                        Cbo_DB_SummarizedOnSec.Items.Add("Debit")
                    ElseIf Ary_ListOfCC.Count = 3 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Credit")
                        Cbo_DB_SummarizedOnSec.Items.Add("Debit")
                    ElseIf Ary_ListOfCC.Count = 2 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Credit")
                        Cbo_DB_SummarizedOnSec.Items.Add("Debit")
                    ElseIf Ary_ListOfCC.Count = 1 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Credit")
                        Cbo_DB_SummarizedOnSec.Items.Add("Debit")
                    End If
                ElseIf Rb_Summary.Checked = True Then
                    If Ary_ListOfCC.Count >= 4 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")
                        Cbo_DB_SelectFld.Items.Add("CostCentre2")
                        Cbo_DB_SelectFld.Items.Add("CostCentre3")

                        Cbo_DB_SummarizedOn.Items.Add("Credit1")
                        Cbo_DB_SummarizedOn.Items.Add("Credit2")
                        Cbo_DB_SummarizedOn.Items.Add("Credit3")

                        Cbo_DB_SummarizedOnSec.Items.Add("Debit1")
                        Cbo_DB_SummarizedOnSec.Items.Add("Debit2")
                        Cbo_DB_SummarizedOnSec.Items.Add("Debit3")

                    ElseIf Ary_ListOfCC.Count = 3 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")
                        Cbo_DB_SelectFld.Items.Add("CostCentre2")
                        Cbo_DB_SelectFld.Items.Add("CostCentre3")

                        Cbo_DB_SummarizedOn.Items.Add("Credit1")
                        Cbo_DB_SummarizedOn.Items.Add("Credit2")
                        Cbo_DB_SummarizedOn.Items.Add("Credit3")

                        Cbo_DB_SummarizedOnSec.Items.Add("Debit1")
                        Cbo_DB_SummarizedOnSec.Items.Add("Debit2")
                        Cbo_DB_SummarizedOnSec.Items.Add("Debit3")

                    ElseIf Ary_ListOfCC.Count = 2 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")
                        Cbo_DB_SelectFld.Items.Add("CostCentre2")

                        Cbo_DB_SummarizedOn.Items.Add("Credit1")
                        Cbo_DB_SummarizedOn.Items.Add("Credit2")

                        Cbo_DB_SummarizedOnSec.Items.Add("Debit1")
                        Cbo_DB_SummarizedOnSec.Items.Add("Debit2")
                    ElseIf Ary_ListOfCC.Count = 1 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")

                        Cbo_DB_SummarizedOn.Items.Add("Credit1")

                        Cbo_DB_SummarizedOnSec.Items.Add("Debit1")

                    End If
                End If
            End If
        ElseIf Rb_OutFlow_Statement.Checked = True Then
            ' Outflow only: this debit name is the one OK copies into DB_SecondFld, for example
            ' "CC_Debit" for column-wise Summary.
            Cbo_DB_SelectFld.Items.Clear()
            Cbo_DB_SummarizedOn.Items.Clear()
            Cbo_DB_SummarizedOnSec.Items.Clear()

            If Rb_Column_Wise.Checked = True Then
                If Rb_Details.Checked = True Then
                    Cbo_DB_SelectFld.Items.Add("LedgerName")
                    Cbo_DB_SummarizedOn.Items.Add("Debit")

                ElseIf Rb_Summary.Checked = True Then
                    Cbo_DB_SelectFld.Items.Add("CostCentre")
                    Cbo_DB_SummarizedOn.Items.Add("CC_Debit")
                End If
            ElseIf Rb_Row_Wise.Checked = True Then
                If Rb_Details.Checked = True Then
                    If Ary_ListOfCC.Count >= 4 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Debit")
                    ElseIf Ary_ListOfCC.Count = 3 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Debit")
                    ElseIf Ary_ListOfCC.Count = 2 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Debit")
                    ElseIf Ary_ListOfCC.Count = 1 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Debit")
                    End If

                ElseIf Rb_Summary.Checked = True Then
                    If Ary_ListOfCC.Count >= 4 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")
                        Cbo_DB_SelectFld.Items.Add("CostCentre2")
                        Cbo_DB_SelectFld.Items.Add("CostCentre3")

                        Cbo_DB_SummarizedOn.Items.Add("Debit1")
                        Cbo_DB_SummarizedOn.Items.Add("Debit2")
                        Cbo_DB_SummarizedOn.Items.Add("Debit3")

                    ElseIf Ary_ListOfCC.Count = 3 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")
                        Cbo_DB_SelectFld.Items.Add("CostCentre2")
                        Cbo_DB_SelectFld.Items.Add("CostCentre3")

                        Cbo_DB_SummarizedOn.Items.Add("Debit1")
                        Cbo_DB_SummarizedOn.Items.Add("Debit2")
                        Cbo_DB_SummarizedOn.Items.Add("Debit3")

                    ElseIf Ary_ListOfCC.Count = 2 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")
                        Cbo_DB_SelectFld.Items.Add("CostCentre2")

                        Cbo_DB_SummarizedOn.Items.Add("Debit1")
                        Cbo_DB_SummarizedOn.Items.Add("Debit2")
                    ElseIf Ary_ListOfCC.Count = 1 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")

                        Cbo_DB_SummarizedOn.Items.Add("Debit1")

                    End If
                End If
            End If
        ElseIf Rb_InFlowStatement.Checked = True Then
            ' Reached when outflow was just unchecked while inflow stays checked; credit names
            ' replace the previous combined items.
            Cbo_DB_SelectFld.Items.Clear()
            Cbo_DB_SummarizedOn.Items.Clear()
            Cbo_DB_SummarizedOnSec.Items.Clear()

            If Rb_Column_Wise.Checked = True Then
                If Rb_Details.Checked = True Then
                    Cbo_DB_SelectFld.Items.Add("LedgerName")
                    Cbo_DB_SummarizedOn.Items.Add("Credit")

                ElseIf Rb_Summary.Checked = True Then
                    Cbo_DB_SelectFld.Items.Add("CostCentre")
                    Cbo_DB_SummarizedOn.Items.Add("CC_Credit")

                End If
            ElseIf Rb_Row_Wise.Checked = True Then
                If Rb_Details.Checked = True Then
                    If Ary_ListOfCC.Count >= 4 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Credit")

                    ElseIf Ary_ListOfCC.Count = 3 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Credit")

                    ElseIf Ary_ListOfCC.Count = 2 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Credit")

                    ElseIf Ary_ListOfCC.Count = 1 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Credit")

                    End If
                ElseIf Rb_Summary.Checked = True Then
                    If Ary_ListOfCC.Count >= 4 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")
                        Cbo_DB_SelectFld.Items.Add("CostCentre2")
                        Cbo_DB_SelectFld.Items.Add("CostCentre3")

                        Cbo_DB_SummarizedOn.Items.Add("Credit1")
                        Cbo_DB_SummarizedOn.Items.Add("Credit2")
                        Cbo_DB_SummarizedOn.Items.Add("Credit3")

                    ElseIf Ary_ListOfCC.Count = 3 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")
                        Cbo_DB_SelectFld.Items.Add("CostCentre2")
                        Cbo_DB_SelectFld.Items.Add("CostCentre3")

                        Cbo_DB_SummarizedOn.Items.Add("Credit1")
                        Cbo_DB_SummarizedOn.Items.Add("Credit2")
                        Cbo_DB_SummarizedOn.Items.Add("Credit3")

                    ElseIf Ary_ListOfCC.Count = 2 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")
                        Cbo_DB_SelectFld.Items.Add("CostCentre2")

                        Cbo_DB_SummarizedOn.Items.Add("Credit1")
                        Cbo_DB_SummarizedOn.Items.Add("Credit2")

                    ElseIf Ary_ListOfCC.Count = 1 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")

                        Cbo_DB_SummarizedOn.Items.Add("Credit1")

                    End If
                End If
            End If
        End If
        ' Same reset as in the other handlers. SummarizedOnSec is empty in single-statement modes,
        ' so only its assignment is cut short by the Catch.
        Try
            Cbo_DB_SelectFld.SelectedIndex = 0
            Cbo_DB_SummarizedOn.SelectedIndex = 0
            Cbo_DB_SummarizedOnSec.SelectedIndex = 0
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the lists when Details becomes checked. Details offers LedgerName as the field, and
    ''' the amount lists hold Credit, Debit or both according to the statement checks.
    ''' </summary>
    Private Sub Rb_Details_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rb_Details.CheckedChanged
        If Rb_Details.Checked = True Then
            Cbo_DB_SelectFld.Items.Clear()
            Cbo_DB_SummarizedOn.Items.Clear()
            Cbo_DB_SummarizedOnSec.Items.Clear()
            If Rb_InFlowStatement.Checked = True And Rb_OutFlow_Statement.Checked = True Then
                ' Column-wise Details ignores the cost category count.
                If Rb_Column_Wise.Checked = True Then
                    Cbo_DB_SelectFld.Items.Add("LedgerName")
                    Cbo_DB_SummarizedOn.Items.Add("Credit")
                    Cbo_DB_SummarizedOnSec.Items.Add("Debit")
                ElseIf Rb_Row_Wise.Checked = True Then
                    ' As in the row-wise handler, Details items appear only with at least one
                    ' cost category.
                    If Ary_ListOfCC.Count >= 4 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Credit")
                        Cbo_DB_SummarizedOnSec.Items.Add("Debit")
                    ElseIf Ary_ListOfCC.Count = 3 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Credit")
                        Cbo_DB_SummarizedOnSec.Items.Add("Debit")
                    ElseIf Ary_ListOfCC.Count = 2 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Credit")
                        Cbo_DB_SummarizedOnSec.Items.Add("Debit")
                    ElseIf Ary_ListOfCC.Count = 1 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Credit")
                        Cbo_DB_SummarizedOnSec.Items.Add("Debit")
                    End If
                End If
            ElseIf Rb_InFlowStatement.Checked = True Then
                ' Inflow alone: LedgerName with Credit, and no secondary amount.
                If Rb_Column_Wise.Checked = True Then
                    Cbo_DB_SelectFld.Items.Add("LedgerName")
                    Cbo_DB_SummarizedOn.Items.Add("Credit")
                ElseIf Rb_Row_Wise.Checked = True Then
                    If Ary_ListOfCC.Count >= 4 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Credit")
                    ElseIf Ary_ListOfCC.Count = 3 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Credit")
                    ElseIf Ary_ListOfCC.Count = 2 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Credit")
                    ElseIf Ary_ListOfCC.Count = 1 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Credit")
                    End If
                End If
            ElseIf Rb_OutFlow_Statement.Checked = True Then
                ' Outflow alone: LedgerName with Debit in SummarizedOn.
                If Rb_Column_Wise.Checked = True Then
                    Cbo_DB_SelectFld.Items.Add("LedgerName")
                    Cbo_DB_SummarizedOn.Items.Add("Debit")
                ElseIf Rb_Row_Wise.Checked = True Then
                    ' Row-wise outflow Details gives LedgerName and Debit for any count from 1 up;
                    ' with 0 categories both lists stay empty.
                    If Ary_ListOfCC.Count >= 4 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Debit")
                    ElseIf Ary_ListOfCC.Count = 3 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Debit")
                    ElseIf Ary_ListOfCC.Count = 2 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Debit")
                    ElseIf Ary_ListOfCC.Count = 1 Then
                        Cbo_DB_SelectFld.Items.Add("LedgerName")
                        Cbo_DB_SummarizedOn.Items.Add("Debit")
                    End If
                End If
            End If
        End If

        ' If neither layout option is checked, every branch above adds nothing, so all three
        ' assignments are skipped and no selection is made.
        Try
            Cbo_DB_SelectFld.SelectedIndex = 0
            Cbo_DB_SummarizedOn.SelectedIndex = 0
            Cbo_DB_SummarizedOnSec.SelectedIndex = 0
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the lists when Summary becomes checked. Column-wise offers the single CostCentre
    ''' field. Row-wise offers numbered CostCentre, Credit and Debit fields, up to three by cost
    ''' category count, and none for 0.
    ''' </summary>
    Private Sub Rb_Summary_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rb_Summary.CheckedChanged
        ' Acting only on the checked transition keeps an unchecking event from clearing lists that
        ' another handler has just filled.
        If Rb_Summary.Checked = True Then
            Cbo_DB_SelectFld.Items.Clear()
            Cbo_DB_SummarizedOn.Items.Clear()
            Cbo_DB_SummarizedOnSec.Items.Clear()
            ' With both statements, column-wise gives the cost centre with its credit and debit
            ' amounts, while row-wise numbers them by category count.
            If Rb_InFlowStatement.Checked = True And Rb_OutFlow_Statement.Checked = True Then
                If Rb_Column_Wise.Checked = True Then
                    Cbo_DB_SelectFld.Items.Add("CostCentre")
                    Cbo_DB_SummarizedOn.Items.Add("CC_Credit")
                    Cbo_DB_SummarizedOnSec.Items.Add("CC_Debit")
                ElseIf Rb_Row_Wise.Checked = True Then
                    ' Worked example: with 5 categories, this branch gives CostCentre1 to
                    ' CostCentre3 in SelectFld, Credit1 to Credit3 and Debit1 to Debit3 in the
                    ' amount lists. For the two prompting titles, OK will still ask before
                    ' proceeding, because 5 is above four.
                    If Ary_ListOfCC.Count >= 4 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")
                        Cbo_DB_SelectFld.Items.Add("CostCentre2")
                        Cbo_DB_SelectFld.Items.Add("CostCentre3")

                        Cbo_DB_SummarizedOn.Items.Add("Credit1")
                        Cbo_DB_SummarizedOn.Items.Add("Credit2")
                        Cbo_DB_SummarizedOn.Items.Add("Credit3")

                        Cbo_DB_SummarizedOnSec.Items.Add("Debit1")
                        Cbo_DB_SummarizedOnSec.Items.Add("Debit2")
                        Cbo_DB_SummarizedOnSec.Items.Add("Debit3")

                    ElseIf Ary_ListOfCC.Count = 3 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")
                        Cbo_DB_SelectFld.Items.Add("CostCentre2")
                        Cbo_DB_SelectFld.Items.Add("CostCentre3")

                        Cbo_DB_SummarizedOn.Items.Add("Credit1")
                        Cbo_DB_SummarizedOn.Items.Add("Credit2")
                        Cbo_DB_SummarizedOn.Items.Add("Credit3")

                        Cbo_DB_SummarizedOnSec.Items.Add("Debit1")
                        Cbo_DB_SummarizedOnSec.Items.Add("Debit2")
                        Cbo_DB_SummarizedOnSec.Items.Add("Debit3")

                    ElseIf Ary_ListOfCC.Count = 2 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")
                        Cbo_DB_SelectFld.Items.Add("CostCentre2")

                        Cbo_DB_SummarizedOn.Items.Add("Credit1")
                        Cbo_DB_SummarizedOn.Items.Add("Credit2")

                        Cbo_DB_SummarizedOnSec.Items.Add("Debit1")
                        Cbo_DB_SummarizedOnSec.Items.Add("Debit2")
                    ElseIf Ary_ListOfCC.Count = 1 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")

                        Cbo_DB_SummarizedOn.Items.Add("Credit1")

                        Cbo_DB_SummarizedOnSec.Items.Add("Debit1")

                    End If
                End If
            ElseIf Rb_InFlowStatement.Checked = True Then
                ' Inflow only: the column-wise amount is CC_Credit, and no secondary list is
                ' filled.
                If Rb_Column_Wise.Checked = True Then
                    Cbo_DB_SelectFld.Items.Add("CostCentre")
                    Cbo_DB_SummarizedOn.Items.Add("CC_Credit")
                ElseIf Rb_Row_Wise.Checked = True Then
                    ' Row-wise inflow Summary offers credit names only, for example Credit1 and
                    ' Credit2 with two categories.
                    If Ary_ListOfCC.Count >= 4 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")
                        Cbo_DB_SelectFld.Items.Add("CostCentre2")
                        Cbo_DB_SelectFld.Items.Add("CostCentre3")

                        Cbo_DB_SummarizedOn.Items.Add("Credit1")
                        Cbo_DB_SummarizedOn.Items.Add("Credit2")
                        Cbo_DB_SummarizedOn.Items.Add("Credit3")
                    ElseIf Ary_ListOfCC.Count = 3 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")
                        Cbo_DB_SelectFld.Items.Add("CostCentre2")
                        Cbo_DB_SelectFld.Items.Add("CostCentre3")

                        Cbo_DB_SummarizedOn.Items.Add("Credit1")
                        Cbo_DB_SummarizedOn.Items.Add("Credit2")
                        Cbo_DB_SummarizedOn.Items.Add("Credit3")

                    ElseIf Ary_ListOfCC.Count = 2 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")
                        Cbo_DB_SelectFld.Items.Add("CostCentre2")

                        Cbo_DB_SummarizedOn.Items.Add("Credit1")
                        Cbo_DB_SummarizedOn.Items.Add("Credit2")

                    ElseIf Ary_ListOfCC.Count = 1 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")

                        Cbo_DB_SummarizedOn.Items.Add("Credit1")

                    End If
                End If
            ElseIf Rb_OutFlow_Statement.Checked = True Then
                ' Outflow only: CC_Debit goes into SummarizedOn, the list OK reads as the only
                ' amount.
                If Rb_Column_Wise.Checked = True Then
                    Cbo_DB_SelectFld.Items.Add("CostCentre")
                    Cbo_DB_SummarizedOn.Items.Add("CC_Debit")
                ElseIf Rb_Row_Wise.Checked = True Then
                    ' Row-wise outflow Summary offers at most Debit1 to Debit3, all in
                    ' SummarizedOn.
                    If Ary_ListOfCC.Count >= 4 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")
                        Cbo_DB_SelectFld.Items.Add("CostCentre2")
                        Cbo_DB_SelectFld.Items.Add("CostCentre3")

                        Cbo_DB_SummarizedOn.Items.Add("Debit1")
                        Cbo_DB_SummarizedOn.Items.Add("Debit2")
                        Cbo_DB_SummarizedOn.Items.Add("Debit3")

                    ElseIf Ary_ListOfCC.Count = 3 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")
                        Cbo_DB_SelectFld.Items.Add("CostCentre2")
                        Cbo_DB_SelectFld.Items.Add("CostCentre3")

                        Cbo_DB_SummarizedOn.Items.Add("Debit1")
                        Cbo_DB_SummarizedOn.Items.Add("Debit2")
                        Cbo_DB_SummarizedOn.Items.Add("Debit3")

                    ElseIf Ary_ListOfCC.Count = 2 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")
                        Cbo_DB_SelectFld.Items.Add("CostCentre2")

                        Cbo_DB_SummarizedOn.Items.Add("Debit1")
                        Cbo_DB_SummarizedOn.Items.Add("Debit2")

                    ElseIf Ary_ListOfCC.Count = 1 Then
                        Cbo_DB_SelectFld.Items.Add("CostCentre1")

                        Cbo_DB_SummarizedOn.Items.Add("Debit1")

                    End If
                End If
            End If
        End If
        ' Selection reset as elsewhere. With row-wise Summary and 0 categories all three lists are
        ' empty, so nothing gets selected.
        Try
            Cbo_DB_SelectFld.SelectedIndex = 0
            Cbo_DB_SummarizedOn.SelectedIndex = 0
            Cbo_DB_SummarizedOnSec.SelectedIndex = 0
        Catch ex As Exception

        End Try
    End Sub
End Class
