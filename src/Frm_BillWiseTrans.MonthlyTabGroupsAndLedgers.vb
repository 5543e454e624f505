' Handles the monthly-tab choices of the bill-wise form: which voucher types, primary groups and
' ledgers the user can pick, filled from Tally. Voucher type names come from an XML export request
' for the financial year typed in Txt_FinYear, while primary groups and ledgers come from ODBC
' queries whose source table depends on the All, Expense or Revenue ledger radio button. The
' handlers pass choices through shared form fields (DB_Ledgers_Status, DB_PriGrp_Name,
' DB_PriGrp_Status, DB_PriGrp_List, Close_LoadingBox) and fill autocomplete lists (lst, lst2,
' MySource, MySource2). The primary group list is filled before a click on Rb_Group1 reads its
' selection, and a group-based ledger load only runs after the selection dialog has closed.
Imports System.Xml

Partial Public Class Frm_BillWiseTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that event handlers can bind to these controls with Handles clauses.
    ''' </summary>
    Friend WithEvents Grp_Equal1 As GroupBox
    Friend WithEvents Cbo_LedgerName1 As ComboBox
    Friend WithEvents Grp_Mon_Contains As GroupBox
    Friend WithEvents Grp_Grouped1 As GroupBox
    Friend WithEvents Chk_Grpledger1 As CheckedListBox
    Friend WithEvents Cbo_LoadGroup1 As ComboBox


    Private Sub Rb_Ext_All1_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ext_All1.CheckedChanged
        ' When All is chosen the voucher type checklist and its select-all control are hidden, and
        ' when it is cleared they are shown again.
        If Rb_Ext_All1.Checked = True Then
            Chk_Ext_VchType1.Visible = False
            Chk_AllVchSelectAll.Visible = False
        ElseIf Rb_Ext_All1.Checked = False Then
            Chk_Ext_VchType1.Visible = True
            Chk_AllVchSelectAll.Visible = True
        End If
    End Sub

    Private Sub Rb_Ext_Select1_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ext_Select1.CheckedChanged
        ' CheckedChanged fires on both checking and unchecking, so the checklist is emptied either
        ' way before it is refilled; any error in the refill is swallowed and leaves the list
        ' empty.
        Try
            Chk_Ext_VchType1.Items.Clear()
            SpecificVchTypeIn_MonthlyTabNew()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fetches the voucher type names that have statistics for one financial year and, in Select
    ''' mode, lists them in Chk_Ext_VchType1 for the user to tick.
    ''' </summary>
    Private Sub Ext_AllLedger1()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        If Txt_FinYear.Text = "" Then
            MessageBox.Show("Please enter Fin. Year Beginning", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        FinYearStart = Txt_FinYear.Text
        ' The year text must be numeric: VB adds 1 to its numeric value, so a year Y gives a
        ' period from 01-Apr-Y to 31-Mar-(Y+1). Non-numeric text throws here, outside the Try
        ' blocks.
        FinYearEnd = Txt_FinYear.Text + 1
        Try
            Dim response As String = Nothing
            RequestXML = Nothing
            STartProgressBar()
            Try
                ' Asks for the VchType Statistics report in XML, with its from and to dates set
                ' through inline TDL for the period above.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>VchType Statistics</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""VchType Statistics"" ISMODIFY=""Yes""><ADD>SET: SVFROMDATE:""01-Apr-" & FinYearStart & """</ADD><ADD>SET: SVTODATE:""31-Mar-" & FinYearEnd & """</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                response = Nothing
                ' Response_TallyRequest takes no arguments, so RequestXML is assigned before the
                ' call.
                response = Response_TallyRequest()
                Try
                    ' Removes every question mark from the reply; a Nothing reply makes this
                    ' throw, and that error is swallowed.
                    response = response.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' In VB a String compared with Nothing is also equal when it is empty, so both a
            ' missing reply and an empty reply end the method here.
            If response = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try
                Dim org As String = response
                ' Encoded CR/LF and &quot; entities are removed before parsing, so quotes inside
                ' names are lost.
                Dim pattern As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                Dim dst As String = pattern.Replace(org, "")
                response = dst
            Catch ex As Exception
            End Try
            Try
                ' Character 5 is not allowed in XML 1.0, so it is replaced by a space before
                ' parsing.
                response = response.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try

            Try
                Dim xmlFile As New System.Xml.XmlDocument()
                Try
                    ' Parses the reply in memory first; if that fails, GetNewXMLFile is given the
                    ' reply and the document is reloaded from test_Db.XML under pfFolderPath.
                    xmlFile.Load(New IO.StringReader(response))
                Catch ex As Exception
                    GetNewXMLFile(response)
                    xmlFile.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                Dim node As XmlNodeList
                ' An absolute path from the root yields at most the single ENVELOPE element, so
                ' the outer loop runs once at most.
                node = xmlFile.DocumentElement.SelectNodes("/ENVELOPE")

                Dim AuditStatName As String = Nothing
                Dim a As New ArrayList
                Dim SN As String = Nothing
                Dim b As New ArrayList

                For Each nde As XmlNode In node
                    Dim t As Integer = 0
                    ' Only direct AUDITSTATNAME children of ENVELOPE are read, in document order.
                    Dim l As XmlNodeList = nde.SelectNodes(("AUDITSTATNAME"))
                    For Each nde1 As XmlNode In l
                        Try
                            AuditStatName = nde1.InnerText
                            a.Add(AuditStatName)
                        Catch ex As Exception
                        End Try
                    Next

                    If Rb_Ext_Select1.Checked = True Then
                        ' Indexes 0 to l.Count - 1 of a match this node's names only because
                        ' ENVELOPE is processed once; add errors are swallowed one by one.
                        For n As Integer = 0 To l.Count - 1 Step 1
                            Try
                                Chk_Ext_VchType1.Items.Add(a(n))
                            Catch ex As Exception
                            End Try
                        Next
                    End If
                Next

                If Rb_Ext_All1.Checked = True Then
                ElseIf Rb_Ext_Select1.Checked = True Then
                    ' Only Select mode needs names, so an empty list is reported there; All mode
                    ' goes on without checking.
                    If Chk_Ext_VchType1.Items.Count = 0 Then
                        EndProgressBar()
                        MessageBox.Show("There are no voucher types for the specified period.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                End If

                EndProgressBar()

            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            ' EndProgressBar is called twice on this path; the screen and alert settings are
            ' restored before the message is shown.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
            Exit Sub
        End Try
    End Sub

    Private Sub Chk_PrimaryGroup1_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_PrimaryGroup1.CheckedChanged
        Try
            ' Setting Checked = False on Rb_Group1 and Rb_Ledger1 does not run their handlers,
            ' since those handle Click rather than CheckedChanged; this only clears the radio
            ' buttons.
            If Chk_PrimaryGroup1.Checked = True Then
                Cb_PrimaryGroupList1.Visible = True
                LoadPrimaryGroup1()
                Rb_Group1.Checked = False
                Rb_Ledger1.Checked = False
                Rb_Mon_Contains.Checked = False
                ' The status is kept as the text "True" or "False", not as a Boolean.
                DB_PriGrp_Status = "True"
            ElseIf Chk_PrimaryGroup1.Checked = False Then
                Cb_PrimaryGroupList1.Visible = False
                DB_PriGrp_Status = "False"
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds Cb_PrimaryGroupList1 from Tally's ODBC interface. Each run starts from the
    ''' placeholder at index 0 and All at index 1, then adds distinct primary groups. If none of the
    ''' three ledger radio buttons is checked, only those two items remain.
    ''' </summary>
    Private Sub LoadPrimaryGroup1()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        STartProgressBar()
        Cb_PrimaryGroupList1.Items.Clear()
        lst2.Clear()
        MySource2.Clear()
        Cb_PrimaryGroupList1.Items.Add("--Please Select Pri.Group--")
        Cb_PrimaryGroupList1.Items.Add("All")
        If Rb_All_Ledger1.Checked = True Then
            Try
                Dim conn As New Odbc.OdbcConnection
                Dim dt As New DataTable
                Try
                    ' The DSN follows the bitness of the process: a 4-byte pointer picks the
                    ' 32-bit TallyODBC_9000 DSN and an 8-byte pointer picks TallyODBC64_9000.
                    If (IntPtr.Size = 4) Then
                        conn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf (IntPtr.Size = 8) Then
                        conn = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try

                Dim query As String = ""
                ' Keeps only groups with some activity: a non-zero opening balance, this-year
                ' balance, cash inflow or cash outflow.
                query = "Select $_PrimaryGroup From Groups Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                ' The connection is closed in Finally, so it is released even when the fill fails.
                conn.Open()
                Try
                    Dim da As New Odbc.OdbcDataAdapter(query, conn)
                    da.Fill(dt)
                Finally
                    conn.Close()
                End Try
                For Each row As DataRow In dt.Rows
                    ' Items.Contains keeps the combo entries unique, and values equal to Nothing
                    ' (which includes empty strings) are skipped, so lst2 holds the same unique
                    ' names as the combo.
                    If Cb_PrimaryGroupList1.Items.Contains(row(0)) Then
                    ElseIf (row(0) = Nothing) Then
                    Else
                        Cb_PrimaryGroupList1.Items.Add(row(0))
                        lst2.Add(row(0))
                    End If
                Next
                Try
                    MySource2.AddRange(lst2.ToArray())
                    Cb_PrimaryGroupList1.AutoCompleteCustomSource = MySource2
                    Cb_PrimaryGroupList1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cb_PrimaryGroupList1.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception
                End Try
                ' Resets the selection to the placeholder after each reload.
                Cb_PrimaryGroupList1.SelectedIndex = 0
            Catch ex As Exception
            End Try
        ElseIf Rb_Exp_ledger1.Checked = True Then
            Try
                Dim conn As New Odbc.OdbcConnection
                Dim dt As New DataTable
                Try
                    If (IntPtr.Size = 4) Then
                        conn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf (IntPtr.Size = 8) Then
                        conn = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try

                Dim query As String = ""
                ' The Expense option reads the same activity filter from the expense-ledger
                ' collection instead of Groups.
                query = "Select $_PrimaryGroup From LedgerUnderExpensesGroup Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                conn.Open()
                Try
                    Dim da As New Odbc.OdbcDataAdapter(query, conn)
                    da.Fill(dt)
                Finally
                    conn.Close()
                End Try
                For Each row As DataRow In dt.Rows
                    If Cb_PrimaryGroupList1.Items.Contains(row(0)) Then
                    ElseIf (row(0) = Nothing) Then
                    Else
                        Cb_PrimaryGroupList1.Items.Add(row(0))
                        lst2.Add(row(0))
                    End If
                Next
                Try
                    MySource2.AddRange(lst2.ToArray())
                    Cb_PrimaryGroupList1.AutoCompleteCustomSource = MySource2
                    Cb_PrimaryGroupList1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cb_PrimaryGroupList1.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception
                End Try
                Cb_PrimaryGroupList1.SelectedIndex = 0

            Catch ex As Exception
            End Try
        ElseIf Rb_MW_Revenue.Checked = True Then
            Try
                Dim conn As New Odbc.OdbcConnection
                Dim dt As New DataTable
                Try
                    If (IntPtr.Size = 4) Then
                        conn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf (IntPtr.Size = 8) Then
                        conn = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try

                Dim query As String = ""
                ' The Revenue option limits ledgers to six named primary groups of income,
                ' expense, purchase and sales, and also requires some activity on the ledger.
                query = "Select $_PrimaryGroup From ListofAllLedgers Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And ($OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0)"
                conn.Open()
                Try
                    Dim da As New Odbc.OdbcDataAdapter(query, conn)
                    da.Fill(dt)
                Finally
                    conn.Close()
                End Try
                For Each row As DataRow In dt.Rows
                    If Cb_PrimaryGroupList1.Items.Contains(row(0)) Then
                    ElseIf (row(0) = Nothing) Then
                    Else
                        Cb_PrimaryGroupList1.Items.Add(row(0))
                        lst2.Add(row(0))
                    End If
                Next
                Try
                    MySource2.AddRange(lst2.ToArray())
                    Cb_PrimaryGroupList1.AutoCompleteCustomSource = MySource2
                    Cb_PrimaryGroupList1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cb_PrimaryGroupList1.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception
                End Try
                Cb_PrimaryGroupList1.SelectedIndex = 0
            Catch ex As Exception
            End Try
        End If


        EndProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    Private Sub Rb_Group1_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Group1.Click
        ' This handles Click, so it runs only when the user clicks, not when code changes Checked.
        If Rb_Group1.Checked = True Then
            Grp_Grouped1.Visible = True
            Cbo_LoadGroup1.Items.Clear()
            If Rb_All_Ledger1.Checked = True Then
                DB_Ledgers_Status = "All"
            ElseIf Rb_Exp_ledger1.Checked = True Then
                DB_Ledgers_Status = "Expense"
            ElseIf Rb_MW_Revenue.Checked = True Then
                DB_Ledgers_Status = "Revenue"
            End If

            If Chk_PrimaryGroup1.Checked = True Then
                ' Throws if nothing is selected in the primary group combo; the outer handler has
                ' no Try.
                DB_PriGrp_Name = Cb_PrimaryGroupList1.SelectedItem.ToString
            End If

            ' The status and group name are set before this modal dialog opens, so they are in
            ' place while it runs.
            Dim frm As New Frm_SelectLedgerBasedOnParent
            frm.ShowDialog()
            frm.Dispose()
            ' A Close_LoadingBox value of "Close" skips the ledger load.
            If Close_LoadingBox = "Close" Then
            Else
                LoadValidLedgerGroup1()
            End If
            EndProgressBar()
            Grp_Equal1.Visible = False
            Grp_Mon_Contains.Visible = False
            EndProgressBar()
        End If
    End Sub

    ''' <summary>
    ''' Fills Chk_Grpledger1 with the ledgers whose parent matches any entry in DB_PriGrp_List. The
    ''' list is not cleared first, so ledgers from earlier runs stay, and only exact duplicates are
    ''' skipped.
    ''' </summary>
    Private Sub LoadValidLedgerGroup1()
        If DB_PriGrp_List.Count = 0 Then
            EndProgressBar()
        Else
            STartProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            FinYearStart = Txt_FinYear.Text
            FinYearEnd = Txt_FinYear.Text + 1
            Dim PriGrp_Query As String = Nothing
            For lp As Integer = 0 To DB_PriGrp_List.Count - 1 Step 1
                Dim pri As String = Nothing
                pri = DB_PriGrp_List(lp).ToString
                ' A name containing a dot is matched with Contains instead of equality; each
                ' clause is joined with " Or ".
                If pri.Contains(".") Then
                    PriGrp_Query &= "$Parent Contains " & """" & pri & """" & " Or "

                Else
                    PriGrp_Query &= "$Parent = " & """" & pri & """" & " Or "
                End If
            Next
            ' Trims the trailing " Or " one character class at a time: space, then r, then O, then
            ' space. For one group G, the text $Parent = "G" Or  becomes $Parent = "G". Each
            ' clause ends with a closing quote, so the trimming stops there.
            PriGrp_Query = PriGrp_Query.TrimEnd(" ")
            PriGrp_Query = PriGrp_Query.TrimEnd("r")
            PriGrp_Query = PriGrp_Query.TrimEnd("O")
            PriGrp_Query = PriGrp_Query.TrimEnd(" ")
            Try
                Dim conn As New Odbc.OdbcConnection
                Dim dt As New DataTable
                Try
                    If (IntPtr.Size = 4) Then
                        conn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf (IntPtr.Size = 8) Then
                        conn = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try

                Dim query As String = ""
                ' Selects ledger names from ListofAllLedgers filtered by the parent clause built
                ' above.
                query = "Select $Name as [Name] from ListofAllLedgers Where " & PriGrp_Query & ""
                conn.Open()
                Try
                    Dim da As New Odbc.OdbcDataAdapter(query, conn)
                    da.Fill(dt)
                Finally
                    conn.Close()
                End Try
                For Each row As DataRow In dt.Rows
                    If Chk_Grpledger1.Items.Contains(row(0)) Then
                    ElseIf (row(0) = Nothing) Then
                    Else
                        Chk_Grpledger1.Items.Add(row(0))
                        lst.Add(row(0))
                    End If
                Next
                Try
                    ' Only MySource receives the names; no autocomplete source is attached to a
                    ' control here.
                    MySource.AddRange(lst.ToArray())
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try
            EndProgressBar()
        End If

    End Sub

    Private Sub Rb_Ledger1_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ledger1.Click
        ' Like Rb_Group1, this runs on Click. It resets the ledger combo to its placeholder and
        ' loads it through LoadValidLedger1 before hiding the grouped and contains panels.
        If Rb_Ledger1.Checked = True Then
            Grp_Equal1.Visible = True
            Cbo_LedgerName1.Items.Clear()
            Cbo_LedgerName1.Items.Add("--Please Select Ledger Name--")
            LoadValidLedger1()
            Grp_Grouped1.Visible = False
            Grp_Mon_Contains.Visible = False
        End If
    End Sub

End Class
