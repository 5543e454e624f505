' Manages ledger selection on the cost-centre form. Three radio buttons choose between picking
' ledgers by parent group, from a ledger-name list, or by typed text, and each choice clears and
' refills its own checked list. Ledger and primary-group names come from an ODBC data source, with
' queries that keep only rows that have a non-zero balance or cash flow. Voucher-type names come
' from an XML request whose response is cleaned before it is parsed. Shared form fields carry
' state across a modal dialog: DB_Ledgers_Status and DB_PriGrp_Name are set before it opens, and
' Close_LoadingBox and DB_PriGrp_List are used after it closes.
Imports System.Data.Odbc
Imports System.Xml
Imports System.IO
Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    'For Fetching Debtors 

    'For Fetching Debtors 

    Private Sub Rb_Group_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Group.Click
        ' The handler is wired to Click, not CheckedChanged, so it runs on every click. The
        ' Checked test keeps the reload from running unless this option is actually selected.
        If Rb_Group.Checked = True Then

            Grp_Grouped.Visible = True
            Cbo_LoadGroup.Items.Clear()
            Chk_Grpledger.Items.Clear()

            ' The group list is emptied here, before the dialog opens, so a cancelled dialog
            ' leaves no names from an earlier load.
            lst.Clear()
            ' DB_Ledgers_Status and DB_PriGrp_Name are set before ShowDialog so that the values
            ' are already in place while the dialog is open. If no filter radio is checked,
            ' DB_Ledgers_Status keeps its previous value.
            If Rb_All_Ledgers.Checked Then
                DB_Ledgers_Status = "All"
            ElseIf Rb_Exp_Ledgers.Checked Then
                DB_Ledgers_Status = "Expense"
            ElseIf Rb_Ext_Revenue.Checked = True Then
                DB_Ledgers_Status = "Revenue"
            End If
            If Chk_PrimaryGroup.Checked Then
                DB_PriGrp_Name = CStr(Cb_PrimaryGroupList.SelectedItem)
            End If
            ' ShowDialog blocks until the dialog closes, so Close_LoadingBox and the group list
            ' filled during the dialog are only read afterwards. The form is disposed straight
            ' after it returns.
            Dim f As New Frm_SelectLedgerBasedOnParent
            f.ShowDialog()
            f.Dispose()
            ' A Close_LoadingBox value of "Close" skips the ledger query, which leaves
            ' Chk_Grpledger empty.
            If Close_LoadingBox = "Close" Then

            Else
                LoadValidLedgerGroup()
            End If


            Grp_Equal.Visible = False
            Grp_Containing.Visible = False

            ' EndProgressBar runs on both branches, including the cancelled one where this handler
            ' never started a progress bar itself.
            EndProgressBar()
        End If
    End Sub
    ''' <summary>
    ''' Also wired to Click. Clearing Cbo_LedgerName can raise its SelectedIndexChanged handler with
    ''' no selected item, and that handler absorbs the resulting error.
    ''' </summary>
    Private Sub Rb_Ledger_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ledger.Click
        If Rb_Ledger.Checked = True Then


            Grp_Equal.Visible = True
            Cbo_LedgerName.Items.Clear()
            Chk_SelectLedger.Items.Clear()
            ' The placeholder is added before LoadValidLedger, so it stays at index 0 ahead of the
            ' loaded names.
            Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")
            LoadValidLedger()
            Grp_Grouped.Visible = False
            Grp_Containing.Visible = False

        End If
    End Sub
    Private Sub Rb_Containing_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Containing.Click
        If Rb_Containing.Checked = True Then


            Grp_Containing.Visible = True
            Txt_Containing.Text = ""
            Chk_Containing.Items.Clear()
            Grp_Grouped.Visible = False

            Grp_Equal.Visible = False

            ' EmpRow is called only after the containing-text box and its list have been reset.
            EmpRow()
        End If
    End Sub
    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        If Chk_SelectAll.Checked Then
            SelectAll(Chk_SelectLedger)
            ' Once every item is checked, a single checked ledger unchecks Chk_Ledgerwise. Two or
            ' more leave Chk_Ledgerwise as it was.
            If Chk_SelectLedger.CheckedItems.Count > 1 Then

            ElseIf Chk_SelectLedger.CheckedItems.Count = 1 Then
                Chk_Ledgerwise.Checked = False
            End If
        Else
            ' After unselecting, GroupBox6 is hidden, and Chk_Ledgerwise is unchecked whenever one
            ' or zero items remain checked.
            UnSelectAll(Chk_SelectLedger)
            GroupBox6.Visible = False
            If Chk_SelectLedger.CheckedItems.Count > 1 Then

            ElseIf Chk_SelectLedger.CheckedItems.Count = 1 Then
                Chk_Ledgerwise.Checked = False
            ElseIf Chk_SelectLedger.CheckedItems.Count = 0 Then
                Chk_Ledgerwise.Checked = False
            End If

        End If
    End Sub
    ''' <summary>
    ''' Same rules as Chk_SelectAll, applied to the group-based list Chk_Grpledger.
    ''' </summary>
    Private Sub Chk_GrpSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_GrpSelectAll.CheckedChanged
        If Chk_GrpSelectAll.Checked Then
            SelectAll(Chk_Grpledger)
            If Chk_Grpledger.CheckedItems.Count > 1 Then

            ElseIf Chk_Grpledger.CheckedItems.Count = 1 Then
                Chk_Ledgerwise.Checked = False
            End If
        Else
            UnSelectAll(Chk_Grpledger)
            GroupBox6.Visible = False
            If Chk_Grpledger.CheckedItems.Count > 1 Then

            ElseIf Chk_Grpledger.CheckedItems.Count = 1 Then
                Chk_Ledgerwise.Checked = False
            ElseIf Chk_Grpledger.CheckedItems.Count = 0 Then
                Chk_Ledgerwise.Checked = False
            End If

        End If
    End Sub
    Private Sub Btn_Ext_Par_Clear_Click(sender As Object, e As EventArgs) Handles Btn_Ext_Par_Clear.Click
        Try

            ' Only the checked ledger list is cleared. The group combo and the lst and MySource
            ' collections keep their contents.
            Chk_Grpledger.Items.Clear()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Btn_LoadLedger_Click(sender As Object, e As EventArgs) Handles Btn_LoadLedger.Click
        Try
            ' Any error from LoadContainsLedger is swallowed silently, so a failed load shows no
            ' message.
            LoadContainsLedger()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same rules as Chk_SelectAll, applied to the containing-text list Chk_Containing.
    ''' </summary>
    Private Sub Chk_Con_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Con_SelectAll.CheckedChanged
        If Chk_Con_SelectAll.Checked Then
            SelectAll(Chk_Containing)
            If Chk_Containing.CheckedItems.Count > 1 Then

            ElseIf Chk_Containing.CheckedItems.Count = 1 Then
                Chk_Ledgerwise.Checked = False
            End If
        Else
            UnSelectAll(Chk_Containing)
            GroupBox6.Visible = False
            If Chk_Containing.CheckedItems.Count > 1 Then

            ElseIf Chk_Containing.CheckedItems.Count = 1 Then
                Chk_Ledgerwise.Checked = False
            ElseIf Chk_Containing.CheckedItems.Count = 0 Then
                Chk_Ledgerwise.Checked = False
            End If

        End If
    End Sub

    Private Sub Btn_criteria_Click(sender As Object, e As EventArgs) Handles Btn_criteria.Click


        Dim exp As New Frm_DayBookcriteria
        ' The criteria dialog is modal, so Ext_Qry is read only after it closes and holds whatever
        ' the dialog left there.
        exp.ShowDialog()

        Txt_Criteria.Text = Ext_Qry

    End Sub
    Private Sub Btn_Clear_Click(sender As Object, e As EventArgs) Handles Btn_Clear.Click

        Txt_Criteria.Text = ""

    End Sub
    ''' <summary>
    ''' Requests voucher-type statistics as XML, cleans the response, and lists the voucher-type
    ''' names in Chk_Ext_VchType when Rb_Ext_Select is checked. Every exit path turns screen
    ''' updating and alerts back on.
    ''' </summary>
    Private Sub Ext_AllLedger()

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try
            ''Step 1 Connectivity Start
            Dim resXML As String = Nothing
            RequestXML = Nothing
            STartProgressBar()
            Try
                ' The envelope asks the server to export the named report in XML format. The
                ' response is collected by Response_TallyRequest rather than returned from this
                ' assignment.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>VchType Statistics</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""VchType Statistics"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                resXML = Nothing
                resXML = Response_TallyRequest()
                Try
                    ' If the response is Nothing, Replace throws. The empty Catch lets execution
                    ' reach the Nothing check below, which exits.
                    resXML = resXML.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ''End Connectivity 

            If resXML = Nothing Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If
            ''============================================================================================================================================
            ''For Escape Sequence Character (&#13;&#10)=Newline OR Carriage Return OR  LINE BREAK
            '' Remove the invalid XML character.it is optional method
            Try
                Dim str As String = resXML
                ' Encoded line breaks and &quot; entities are deleted, not replaced, so
                ' "A&#13;&#10;B" becomes "AB" and quote marks vanish from values.
                Dim rgx As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)

                Dim replacement As String = rgx.Replace(str, "")
                resXML = replacement


            Catch ex As Exception

            End Try
            Try

                ' Character code 5 is swapped for a space, presumably because it cannot appear in
                ' XML 1.0 text and would stop the parser.
                resXML = resXML.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try
            ''

            Try
                Dim doc As XmlDocument
                doc = New XmlDocument()
                Try
                    ' The string is parsed first. If that fails, GetNewXMLFile is expected to
                    ' write test_Db.XML under pfFolderPath, and that file is loaded instead. A
                    ' second failure falls to the outer Catch, which shows the message.
                    doc.Load(New StringReader(resXML))
                Catch ex As Exception
                    ''New File Method
                    GetNewXMLFile(resXML)
                    doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")

                End Try

                Dim xmlnode As XmlNodeList
                ' An absolute path of /ENVELOPE matches only the document's root element, so this
                ' loop runs once or not at all.
                xmlnode = doc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim cnt As Integer
                Dim VchTypeName As String = Nothing
                Dim VchType As New ArrayList
                Dim Groupname As String = Nothing
                Dim Groups As New ArrayList


                For Each xn1 As XmlNode In xmlnode

                    cnt = 0
                    ' Each AUDITSTATNAME child contributes its InnerText as one voucher-type name,
                    ' in document order.
                    Dim xmlNodeLedgerTally As XmlNodeList = xn1.SelectNodes("AUDITSTATNAME")
                    For Each objNode As XmlNode In xmlNodeLedgerTally
                        Try
                            VchTypeName = objNode.InnerText
                            VchType.Add(VchTypeName)
                        Catch ex As Exception

                        End Try
                    Next
                    If Rb_Ext_Select.Checked = True Then
                        ' Names are copied from VchType by position. With a single matched root,
                        ' position LN in the node list is also position LN in VchType.
                        For LN As Integer = 0 To xmlNodeLedgerTally.Count - 1
                            Try
                                Chk_Ext_VchType.Items.Add(VchType(LN))
                            Catch ex As Exception

                            End Try

                        Next
                    End If


                Next
                ' The Rb_Ext_All branch does nothing. Only the Select mode checks whether any
                ' voucher types were found.
                If Rb_Ext_All.Checked = True Then


                ElseIf Rb_Ext_Select.Checked = True Then
                    If Chk_Ext_VchType.Items.Count = 0 Then
                        EndProgressBar()
                        MessageBox.Show("There are no voucher types for the specified period.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Exit Sub
                    End If
                End If
                EndProgressBar()

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
        End Try

    End Sub
    ''' <summary>
    ''' Refills Cb_PrimaryGroupList with distinct primary-group names whose groups or ledgers have a
    ''' non-zero opening balance, current-year balance, inflow or outflow. The source depends on
    ''' which ledger-filter radio is checked. Errors inside each branch are swallowed without a
    ''' message.
    ''' </summary>
    Private Sub LoadPrimaryGroup()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        STartProgressBar()
        Cb_PrimaryGroupList.Items.Clear()
        lst1.Clear()
        MySource1.Clear()

        ' Index 0 is the placeholder and index 1 is "All", so loaded names start at index 2.
        ' Neither fixed entry goes into lst1, so autocomplete never suggests them.
        Cb_PrimaryGroupList.Items.Add("--Please Select Pri.Group--")
        Cb_PrimaryGroupList.Items.Add("All")
        ' If none of the three filter radios is checked, the combo keeps only the two fixed
        ' entries and no item is selected.
        If Rb_All_Ledgers.Checked = True Then ''Load only non zero parents 
            Try

                Dim ASLConnection As New OdbcConnection
                Dim AdpAcc As OdbcDataAdapter
                Dim tblPrimGrp As New DataTable
                Dim Str As String

                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                    ' matching the process bitness is used. Any other size leaves the connection
                    ' without a connection string, and Open then fails inside this branch's Try.
                    If IntPtr.Size = 4 Then
                        ASLConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

                    ElseIf IntPtr.Size = 8 Then

                        ASLConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception

                End Try

                Str = ""
                ' A group can repeat across rows, for example two groups under the same primary
                ' group. The Items.Contains test below keeps only its first occurrence.
                Str = "Select $_PrimaryGroup From Groups Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"

                ASLConnection.Open()
                AdpAcc = New OdbcDataAdapter(Str, ASLConnection)
                AdpAcc.Fill(tblPrimGrp)
                ASLConnection.Close()
                For Each ro As DataRow In tblPrimGrp.Rows
                    If Cb_PrimaryGroupList.Items.Contains(ro.Item(0)) Then

                    Else
                        ' Rows whose first column equals Nothing are skipped, so blank
                        ' primary-group names never reach the list.
                        If ro.Item(0) = Nothing Then
                        Else
                            Cb_PrimaryGroupList.Items.Add(ro.Item(0))
                            lst1.Add(ro.Item(0))
                        End If

                    End If
                Next

                Try
                    MySource1.AddRange(lst1.ToArray())
                    Cb_PrimaryGroupList.AutoCompleteCustomSource = MySource1
                    Cb_PrimaryGroupList.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cb_PrimaryGroupList.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception
                End Try


                ' Index 0 selects the placeholder, so the user must pick a real group.
                Cb_PrimaryGroupList.SelectedIndex = 0
            Catch ex As Exception
            End Try
        ElseIf Rb_Exp_Ledgers.Checked = True Then ''Load only Expense's non zero parents 
            Try

                Dim ASLConnection As New OdbcConnection
                Dim AdpAcc As OdbcDataAdapter
                Dim tblPrimGrp As New DataTable
                Dim Str As String

                Try
                    If IntPtr.Size = 4 Then
                        ASLConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

                    ElseIf IntPtr.Size = 8 Then

                        ASLConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception

                End Try

                Str = ""
                ' Expense mode reads the same four balance fields from the expense-ledger
                ' collection, not from Groups.
                Str = "Select $_PrimaryGroup From LedgerUnderExpensesGroup Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"

                ASLConnection.Open()
                AdpAcc = New OdbcDataAdapter(Str, ASLConnection)
                AdpAcc.Fill(tblPrimGrp)
                ASLConnection.Close()
                For Each ro As DataRow In tblPrimGrp.Rows
                    If Cb_PrimaryGroupList.Items.Contains(ro.Item(0)) Then

                    Else
                        If ro.Item(0) = Nothing Then
                        Else
                            Cb_PrimaryGroupList.Items.Add(ro.Item(0))
                            lst1.Add(ro.Item(0))
                        End If

                    End If
                Next

                Try
                    MySource1.AddRange(lst1.ToArray())
                    Cb_PrimaryGroupList.AutoCompleteCustomSource = MySource1
                    Cb_PrimaryGroupList.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cb_PrimaryGroupList.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception
                End Try


                Cb_PrimaryGroupList.SelectedIndex = 0
            Catch ex As Exception
            End Try
        ElseIf Rb_Ext_Revenue.Checked = True Then ''Load only Direct and Indirect Incomes and Expenses
            Try

                Dim ASLConnection As New OdbcConnection
                Dim AdpAcc As OdbcDataAdapter
                Dim tblPrimGrp As New DataTable
                Dim Str As String

                Try
                    If IntPtr.Size = 4 Then
                        ASLConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

                    ElseIf IntPtr.Size = 8 Then

                        ASLConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception

                End Try

                Str = ""
                ' Revenue mode keeps ledgers under six named income, expense, purchase and sales
                ' primary groups. The group filter and the non-zero filter are each in parentheses
                ' so the Ors inside each are combined before the And.
                Str = "Select $_PrimaryGroup From ListofAllLedgers Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or " &
                       "$_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And ($OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0)"

                ASLConnection.Open()
                AdpAcc = New OdbcDataAdapter(Str, ASLConnection)
                AdpAcc.Fill(tblPrimGrp)
                ASLConnection.Close()
                For Each ro As DataRow In tblPrimGrp.Rows
                    If Cb_PrimaryGroupList.Items.Contains(ro.Item(0)) Then

                    Else
                        If ro.Item(0) = Nothing Then
                        Else
                            Cb_PrimaryGroupList.Items.Add(ro.Item(0))
                            lst1.Add(ro.Item(0))
                        End If

                    End If
                Next

                Try
                    MySource1.AddRange(lst1.ToArray())
                    Cb_PrimaryGroupList.AutoCompleteCustomSource = MySource1
                    Cb_PrimaryGroupList.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cb_PrimaryGroupList.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception
                End Try

                Cb_PrimaryGroupList.SelectedIndex = 0
            Catch ex As Exception
            End Try

        End If
        EndProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Loads every ledger whose parent matches any name in DB_PriGrp_List into Chk_Grpledger and
    ''' the lst and MySource collections. Cbo_LedgerName is cleared first. Query errors are shown in
    ''' a message box.
    ''' </summary>
    Private Sub LoadValidLedgerGroup()
        STartProgressBar()

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Cbo_LedgerName.Items.Clear()
        Chk_Grpledger.Items.Clear()
        Cbo_LoadGroup.Items.Clear()

        lst.Clear()
        MySource.Clear()
        Dim s As String = ""
        ' DB_PriGrp_List must hold at least one name. With none, s stays empty, the query below fails
        ' and its error is shown.
        For l As Integer = 0 To DB_PriGrp_List.Count - 1
            Dim name As String = Nothing
            name = DB_PriGrp_List(l).ToString
            ' A name containing a period is matched with Contains instead of equality. For
            ' example, the list {"Sundry Debtors", "Cap.Acc"} builds $Parent = "Sundry Debtors" Or
            ' $Parent Contains "Cap.Acc" Or , with a trailing space.
            If name.Contains(".") Then
                s = s & "$Parent Contains " & """" & name & """" & " Or "
            Else
                s = s & "$Parent = " & """" & name & """" & " Or "
            End If

        Next
        ' The four TrimEnd calls strip the trailing " Or " one character class at a time: space,
        ' then r, then O, then space. The clause then ends at its closing quote. Because the
        ' clause ends in a quote, the trims cannot eat into a group name.
        s = s.TrimEnd(" ")
        s = s.TrimEnd("r")
        s = s.TrimEnd("O")
        s = s.TrimEnd(" ")
        Try

            Dim ASLConnection As New OdbcConnection
            Dim AdpAcc As OdbcDataAdapter
            Dim tbl As New DataTable
            Dim Str As String

            Try
                If IntPtr.Size = 4 Then
                    ASLConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    ASLConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            Str = ""
            Str = If("Select $Name as [Name] from ListofAllLedgers Where " & s, "")

            ASLConnection.Open()
            ' Finally closes the connection even when the query fails. The error still reaches the
            ' outer Catch and is shown.
            Try
                AdpAcc = New OdbcDataAdapter(Str, ASLConnection)
                AdpAcc.Fill(tbl)
            Finally
                ASLConnection.Close()
            End Try
            For Each ro As DataRow In tbl.Rows
                ' Duplicate ledger names are added once, and rows whose first column equals
                ' Nothing are skipped, so lst and Chk_Grpledger hold the same names in the same
                ' order.
                If Chk_Grpledger.Items.Contains(ro.Item(0)) Then

                Else
                    If ro.Item(0) = Nothing Then
                    Else
                        Chk_Grpledger.Items.Add(ro.Item(0))
                        lst.Add(ro.Item(0))
                    End If

                End If
            Next

            Try
                MySource.AddRange(lst.ToArray())
            Catch ex As Exception
            End Try


        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        EndProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Checks and highlights every item in Chk_SelectLedger whose text equals the chosen combo
    ''' entry. Duplicate names are all marked, and earlier checks are never cleared, so choosing
    ''' several names in turn builds up the selection.
    ''' </summary>
    Private Sub Cbo_LedgerName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LedgerName.SelectedIndexChanged
        Try
            ' When the combo is cleared, SelectedItem is Nothing and ToString throws. The empty
            ' Catch absorbs this, so clearing the combo changes nothing in the list.
            Dim val As String = Cbo_LedgerName.SelectedItem.ToString

            For l As Integer = 0 To Chk_SelectLedger.Items.Count - 1
                ' The placeholder "--Please Select Ledger Name--" matches only a ledger with that
                ' exact text, so choosing it normally checks nothing.
                If val = Chk_SelectLedger.Items(l).ToString Then
                    Chk_SelectLedger.SetItemCheckState(l, CheckState.Checked)
                    Chk_SelectLedger.SetSelected(l, True)
                End If
            Next

        Catch ex As Exception

        End Try


    End Sub

End Class
