' Runs the ledger queries that the ticked boxes pick, with each one written to its own worksheet,
' and manages the boxes that tick or untick whole groups at once. Btn_Ok_Click walks a table of
' boxes and conditions and passes each ticked row to Ledgers_Query, which builds the SELECT,
' writes the sheet and logs the run. The unused-ledger list and the optional index sheet follow
' the loop. Excel alerts and screen updating are turned off for the run and turned back on in a
' Finally block, which also ends the progress bar that Ledgers_Query starts.
Imports System.Data.OleDb
Partial Public Class Frm_Queries
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds one row to TCT_WorkNBackground from three global values, and the database fills in
    ''' Task_Date with Now().
    ''' </summary>
    Private Sub TCT_CheckOption()
        Dim Temp As Date = Now().Date
        Dim SQl2 As String
        Using Dbcom As OleDbConnection = New OleDbConnection
        Dbcom.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;" & "Data Source=C:\ProgramData\WINCER\T_CAAT\Wincer.mdb;Jet OLEDB:Database Password=;"
        Dbcom.Open()
        SQl2 = Nothing
        ' OleDb binds "?" markers by position, so the three AddWithValue calls below must stay in
        ' column order; their names are not used for matching.
        SQl2 = "Insert Into [TCT_WorkNBackground] ([TCT_Temp],[Function_Name],[Condition],[Task_Date]) values (?,?,?,Now())"
        Using wCmd As OleDbCommand = New OleDbCommand(SQl2)
            Using wDa As OleDbDataAdapter = New OleDbDataAdapter()
                wCmd.Connection = Dbcom
                ' Appending "" turns a value of Nothing into an empty string, so the insert gets
                ' text and not a null.
                wCmd.Parameters.AddWithValue("@TCT_Temp", GlobalVariable1.TCT_Check & "")
                wCmd.Parameters.AddWithValue("@Function_Name", GlobalVariable1.GFName & "")
                wCmd.Parameters.AddWithValue("@Condition", GlobalVariable1.gReintFld & "")
                wCmd.ExecuteNonQuery()
            End Using
        End Using
        End Using
    End Sub
    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
        ' Excel's alert and screen-update settings are set back on here as well, in case a run
        ' left them off.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub

    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        ' Any error from opening the help file is ignored, so a missing or broken help file does
        ' not stop the form.
        Try
            Help.ShowHelp(Me, GlobalVariable1.TCAAT_gReHelpFile, HelpNavigator.Topic, "Queries.html")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Setting Checked on each child raises that child's own CheckedChanged. Unticking this box
    ''' clears all five children, even ones the user ticked one by one.
    ''' </summary>
    Private Sub Chk_Q1_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Q1_SelectAll.CheckedChanged
        If Chk_Q1_SelectAll.Checked = True Then
            Chk_Q1_OBACB0.Checked = True
            Chk_Q1_OBOCB0.Checked = True
            Chk_Q2_OBACBG0.Checked = True
            Chk_Q2_OBOCBG0.Checked = True
            Chk_Q2_OBAWCBG0.Checked = True
        Else
            Chk_Q1_OBACB0.Checked = False
            Chk_Q1_OBOCB0.Checked = False
            Chk_Q2_OBACBG0.Checked = False
            Chk_Q2_OBOCBG0.Checked = False
            Chk_Q2_OBAWCBG0.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' This group covers the Q3 amount boxes, both bill-wise boxes and the bill credit period box.
    ''' </summary>
    Private Sub Chk_Q3_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Q3_SelectAll.CheckedChanged
        If Chk_Q3_SelectAll.Checked = True Then
            Chk_Q3_CLG0.Checked = True
            Chk_Q3_OBG0.Checked = True
            Chk_Q3_OAVG0.Checked = True
            Chk_Q4_BWY.Checked = True
            Chk_Q4_BWN.Checked = True
            Chk_BillCreditPeriod.Checked = True
        Else
            Chk_Q3_CLG0.Checked = False
            Chk_Q3_OBG0.Checked = False
            Chk_Q3_OAVG0.Checked = False
            Chk_Q4_BWY.Checked = False
            Chk_Q4_BWN.Checked = False
            Chk_BillCreditPeriod.Checked = False
        End If

    End Sub
    ''' <summary>
    ''' This group covers only the relation-type and related-party boxes.
    ''' </summary>
    Private Sub Chk_Q4_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Q4_SelectAll.CheckedChanged
        If Chk_Q4_SelectAll.Checked = True Then
            Chk_RelationType.Checked = True
            Chk_Q4_RPY.Checked = True
        Else
            Chk_RelationType.Checked = False
            Chk_Q4_RPY.Checked = False
        End If

    End Sub
    ''' <summary>
    ''' Ticks or clears all 21 query boxes, including the two cost-centre boxes that no group box
    ''' covers. Chk_IndexSheet is left as it is.
    ''' </summary>
    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        If Chk_SelectAll.Checked = True Then
            Chk_Q1_OBACB0.Checked = True
            Chk_Q1_OBOCB0.Checked = True
            Chk_Q2_OBACBG0.Checked = True
            Chk_Q2_OBOCBG0.Checked = True
            Chk_Q2_OBAWCBG0.Checked = True
            Chk_Q3_CLG0.Checked = True
            Chk_Q3_OBG0.Checked = True
            Chk_Q3_OAVG0.Checked = True
            Chk_Q4_BWY.Checked = True
            Chk_Q4_BWN.Checked = True
            Chk_Q4_RPY.Checked = True
            Chk_Q4_CCY.Checked = True
            Chk_Q4_CCN.Checked = True
            Chk_Q5_NPan.Checked = True
            Chk_Q5_UnusedLed.Checked = True
            Chk_SunDr_Eql.Checked = True
            Chk_SunDr_NotEql.Checked = True
            Chk_SunCr_Eql.Checked = True
            Chk_SunCr_NotEql.Checked = True
            Chk_BillCreditPeriod.Checked = True
            Chk_RelationType.Checked = True
        Else
            Chk_Q1_OBACB0.Checked = False
            Chk_Q1_OBOCB0.Checked = False
            Chk_Q2_OBACBG0.Checked = False
            Chk_Q2_OBOCBG0.Checked = False
            Chk_Q2_OBAWCBG0.Checked = False
            Chk_Q3_CLG0.Checked = False
            Chk_Q3_OBG0.Checked = False
            Chk_Q3_OAVG0.Checked = False
            Chk_Q4_BWY.Checked = False
            Chk_Q4_BWN.Checked = False
            Chk_Q4_RPY.Checked = False
            Chk_Q4_CCY.Checked = False
            Chk_Q4_CCN.Checked = False
            Chk_Q5_NPan.Checked = False
            Chk_Q5_UnusedLed.Checked = False
            Chk_SunDr_Eql.Checked = False
            Chk_SunDr_NotEql.Checked = False
            Chk_SunCr_Eql.Checked = False
            Chk_SunCr_NotEql.Checked = False
            Chk_BillCreditPeriod.Checked = False
            Chk_RelationType.Checked = False
        End If

    End Sub
    ''' <summary>
    ''' This group covers the four sundry debtor and creditor boxes together with the PAN and
    ''' unused-ledger boxes.
    ''' </summary>
    Private Sub Chk_Q6_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Q6_SelectAll.CheckedChanged
        If Chk_Q6_SelectAll.Checked = True Then
            Chk_SunDr_Eql.Checked = True
            Chk_SunDr_NotEql.Checked = True
            Chk_SunCr_Eql.Checked = True
            Chk_SunCr_NotEql.Checked = True
            Chk_Q5_NPan.Checked = True
            Chk_Q5_UnusedLed.Checked = True
        Else
            Chk_SunDr_Eql.Checked = False
            Chk_SunDr_NotEql.Checked = False
            Chk_SunCr_Eql.Checked = False
            Chk_SunCr_NotEql.Checked = False
            Chk_Q5_NPan.Checked = False
            Chk_Q5_UnusedLed.Checked = False
        End If


    End Sub
    ''' <summary>
    ''' Runs the query of each ticked box, each to its own sheet, Unused Ledgers last, then the
    ''' Index Sheet when ticked. Each query lists the company's ledgers that meet its box's label.
    ''' </summary>
    Private Sub Btn_Ok_Click(sender As Object, e As EventArgs) Handles Btn_Ok.Click
        ' Box, the fields chosen for it under Display Fields, condition (each "?" takes the next
        ' value), values, the column it adds to the default ones, sheet name.
        Dim Queries As Object(,) = {
            {Chk_Q1_OBACB0, TCAAT_DisplayFldList, "$OpeningBalance = ? And $_ClosingBalance = ?", New Object() {0, 0}, Nothing, "Mst_OB0_And_CB0"},
            {Chk_Q1_OBOCB0, TCAAT_DisplayFldList1, "$OpeningBalance = ? Or $_ClosingBalance = ?", New Object() {0, 0}, Nothing, "Mst_OB0_Or_CB0"},
            {Chk_Q2_OBAWCBG0, TCAAT_DisplayFldList2, "$OpeningBalance = $_ClosingBalance And $OpeningBalance > ?", New Object() {0}, Nothing, "Mst_OB_Eq_CB_OBGr0"},
            {Chk_Q2_OBACBG0, TCAAT_DisplayFldList3, "$OpeningBalance > ? And $_ClosingBalance > ?", New Object() {0, 0}, Nothing, "Mst_OBGr0_And_CBGr0"},
            {Chk_Q2_OBOCBG0, TCAAT_DisplayFldList4, "$OpeningBalance > ? Or $_ClosingBalance > ?", New Object() {0, 0}, Nothing, "Mst_OBGr0_Or_CBGr0"},
            {Chk_Q3_CLG0, TCAAT_DisplayFldList5, "$CreditLimit > ?", New Object() {0}, "$CreditLimit as [Credit Limit]", "Mst_CrLimit_Gr0"},
            {Chk_Q3_OBG0, TCAAT_DisplayFldList6, "$Overduebills > ?", New Object() {0}, "$Overduebills as [Overdue Bills]", "Mst_OverdueBills_Gr0"},
            {Chk_Q3_OAVG0, TCAAT_DisplayFldList7, "$_OnAccountValue > ?", New Object() {0}, "$_OnAccountValue as [On Account Value]", "Mst_OnAccValue_Gr0"},
            {Chk_Q4_BWY, TCAAT_DisplayFldList8, "$IsBillWiseOn = ?", New Object() {"Yes"}, "$IsBillWiseOn as [Bill wise On]", "Mst_BillWise_Yes"},
            {Chk_Q4_BWN, TCAAT_DisplayFldList9, "$IsBillWiseOn = ?", New Object() {"No"}, "$IsBillWiseOn as [Bill wise On]", "Mst_BillWise_No"},
            {Chk_BillCreditPeriod, TCAAT_DisplayFldList10, "$BillCreditPeriod <> ?", New Object() {""}, "$BillCreditPeriod as [Bill Credit Period]", "Mst_BillCreditPeriod"},
            {Chk_RelationType, TCAAT_DisplayFldList11, "$RelationType <> ?", New Object() {""}, "$RelationType as [Relation Type]", "Mst_RelationType"},
            {Chk_Q4_RPY, TCAAT_DisplayFldList12, "$IsRelatedParty = ?", New Object() {"Yes"}, "$IsRelatedParty as [Related Party]", "Mst_RelatedParty_Yes"},
            {Chk_Q4_CCY, TCAAT_DisplayFldList13, "$IsCostCentresOn = ?", New Object() {"Yes"}, "$IsCostCentresOn as [Cost Centres]", "Mst_CostCentres_Yes"},
            {Chk_Q4_CCN, TCAAT_DisplayFldList14, "$IsCostCentresOn = ?", New Object() {"No"}, "$IsCostCentresOn as [Cost Centres]", "Mst_CostCentres_No"},
            {Chk_SunDr_Eql, TCAAT_DisplayFldList15, "$_PrimaryGroup = ? And $_ClosingBalance = ?", New Object() {"Sundry Debtors", 0}, Nothing, "Mst_Debtors_Eq0"},
            {Chk_SunDr_NotEql, TCAAT_DisplayFldList16, "$_PrimaryGroup = ? And $_ClosingBalance <> ?", New Object() {"Sundry Debtors", 0}, Nothing, "Mst_Debtors_NotEq0"},
            {Chk_Q5_NPan, TCAAT_DisplayFldList17, "$IncomeTaxNumber <> ?", New Object() {""}, "$NameonPan as [Name on PAN], $IncomeTaxNumber as [PAN]", "Mst_NameOnPAN"},
            {Chk_SunCr_Eql, TCAAT_DisplayFldList18, "$_PrimaryGroup = ? And $_ClosingBalance = ?", New Object() {"Sundry Creditors", 0}, Nothing, "Mst_Creditors_Eq0"},
            {Chk_SunCr_NotEql, TCAAT_DisplayFldList19, "$_PrimaryGroup = ? And $_ClosingBalance <> ?", New Object() {"Sundry Creditors", 0}, Nothing, "Mst_Creditors_NotEq0"}}
        ' Counts the sheets produced; it decides both the "nothing selected" message and whether
        ' the form closes.
        Dim SheetsMade As Integer = 0
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            ' Rows run in table order, so the sheets appear in that order, whatever order the
            ' boxes were ticked in.
            For i As Integer = 0 To Queries.GetUpperBound(0)
                If CType(Queries(i, 0), CheckBox).Checked = False Then Continue For
                ' When the accounting system cannot be reached, the run stops here. Finally still
                ' restores Excel, but the Close below is skipped, so the form stays open.
                If Ledgers_Query(Queries(i, 1), Queries(i, 2), Queries(i, 3), Queries(i, 4), Queries(i, 5)) = False Then Exit Sub
                SheetsMade += 1
            Next
            ' The unused-ledger list is not in the table and is always made after the table's
            ' sheets. For example, ticking Chk_Q3_CLG0 and this box gives SheetsMade = 2.
            If Chk_Q5_UnusedLed.Checked = True Then
                UnUsedLedgersList()
                SheetsMade += 1
            End If
            ' Zero here means no box was ticked; the form stays open so the user can choose.
            If SheetsMade = 0 Then
                MessageBox.Show("Please select the query to run.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If Chk_IndexSheet.Checked = True Then
                ' Errors from building the index sheet are ignored, so the query sheets already
                ' made are kept.
                Try
                    IndexSheet()
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' This runs on every exit path, including Exit Sub and exceptions, so Excel never
            ' stays with alerts and screen updating off.
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
        ' The form closes whenever at least one sheet was made, even if a later step threw.
        If SheetsMade > 0 Then Me.Close()
    End Sub

    ''' <summary>
    ''' Lists the ledgers meeting Condition (each "?" takes the next of Values) from the accounting
    ''' system's ODBC source on a new sheet: their name, groups and balances and the Extra column,
    ''' or under Display Fields the fields chosen for the box (Chosen). Returns False when the
    ''' accounting system cannot be reached.
    ''' </summary>
    Private Function Ledgers_Query(Chosen As ArrayList, Condition As String, Values As Object(), Extra As String, SheetName As String) As Boolean
        Dim selQry As String = Nothing
        ' Fields chosen under Display Fields are used only when at least one was picked; with an
        ' empty list the default columns are used.
        If Rb_Display_Flds.Checked = True AndAlso Chosen.Count > 0 Then
            For DisplayFldIter As Integer = 0 To Chosen.Count - 1
                ' With Chosen = {"$Name", "$Parent"}, this builds "$Name,$Parent,", and TrimEnd
                ' then removes the trailing comma.
                selQry &= Chosen.Item(DisplayFldIter).ToString() & ","
            Next
            selQry = selQry.TrimEnd(",")
        Else
            ' In VB, a String compared with = Nothing is also true for "", so an empty Extra adds
            ' no column, just as Nothing does.
            selQry = "$Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $OpeningBalance as [Opening Balance], $_ClosingBalance as [Closing Balance]" & If(Extra = Nothing, "", ", " & Extra)
        End If
        ' The progress bar started here is ended by the caller's Finally block and not in this
        ' function.
        STartProgressBar()
        ' The query text is, for example, "Select ... from ListofAllLedgers where $CreditLimit >
        ' ?" with Values {0}. The values go in separately and are not written into the text.
        If Not QueryMaster_ToNewSheet("Select " & selQry & " from ListofAllLedgers where " & Condition, Values, SheetName) Then Return False
        ' Passes the captions of the amount columns that a query may produce, whether or not this
        ' particular sheet has them.
        Format_QueryMasterSheet({"Opening Balance", "Closing Balance", "Credit Limit", "Overdue Bills", "On Account Value"})

        'Activity-Log
        Try
            EmptyAuditLogVariables()
            ' Substring(4) removes the "Mst_" prefix that every sheet name in the table has, so
            ' "Mst_CrLimit_Gr0" becomes "Queries_CrLimit_Gr0".
            GFName = "Queries_" & SheetName.Substring(4)
            GetCompanyName()
            ALgReActualFuncName = GFName
            ALgReFirstFld = gReFirstFld
            ' The logged condition is the text with its "?" markers, not the values that filled
            ' them.
            ALgReSecFld = Condition
            ' These read the active workbook and sheet, which are taken to be the ones
            ' QueryMaster_ToNewSheet just made.
            ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
            ActivityLogWrkShtName = CStr(Globals.ThisAddIn.Application.ActiveSheet.Name)
            ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            ALgReintFld = "Queries"
            ' Failures while logging are ignored, so a sheet that was written still counts as
            ' made.
            TCAAT_AddTo_Table(1)
        Catch ex As Exception
        End Try
        Return True
    End Function
End Class
