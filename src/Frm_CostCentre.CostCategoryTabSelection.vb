' Fills the cost-category tab's pickers from a local ODBC data source and responds to the tab's
' checkboxes and radio buttons. Choosing a parent in Cbo_Extract_Parent loads that parent's
' categories into CC_Cbo_LoadGroup. Choosing a category then loads matching cost centre names into
' CC_Chk_Grpledger, either under that parent or across all parents, depending on Rb_CC_Parent. The
' ODBC loaders share one pattern: turn off host screen updating and alerts, start the progress
' bar, clear the target controls, pick a 32-bit or 64-bit DSN, run one query and add each distinct
' non-empty first-column value. AllLedger instead sends an XML export request through
' GlobalVariable1 and reads voucher type names from the reply.
Imports System.Data.Odbc
Imports System.Threading
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml

Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents is what lets the Handles clauses further down attach the handlers for these
    ''' controls.
    ''' </summary>
    Friend WithEvents CC_Chk_GrpSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents CC_Chk_Con_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents CC_Chk_Ext_VchType As System.Windows.Forms.CheckedListBox
    Friend WithEvents CC_Rb_Ext_Select As System.Windows.Forms.RadioButton
    Friend WithEvents CC_Rb_Ext_All As System.Windows.Forms.RadioButton
    Friend WithEvents Chk_Vch_SelectAll As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Loads cost centre names for the category chosen in CC_Cbo_LoadGroup into CC_Chk_Grpledger,
    ''' also recording each name in the shared lst. With Rb_CC_Parent checked, the names are also
    ''' restricted to the parent chosen in Cbo_Extract_Parent. Otherwise they come from every
    ''' parent.
    ''' </summary>
    Private Sub CC_Cbo_LoadGroup_SelectedIndexChanged(sender As Object, e As EventArgs)

        Try

            If Rb_CC_Parent.Checked = True Then

                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Try

                    ' The placeholder sits at index 0, so it is selected whenever the category
                    ' list has just been rebuilt. No query runs for it in parent mode. Any
                    ' exception here, such as from a null SelectedItem, is swallowed and the load
                    ' goes ahead.
                    If CC_Cbo_LoadGroup.SelectedItem.ToString = "--Please select cost category--" Then
                        Exit Sub
                    End If
                Catch ex As Exception
                End Try

                GlobalVariable1.STartProgressBar()
                ' Blocks the UI thread for three seconds after the progress bar starts and before
                ' any query runs.
                Thread.Sleep(3000)

                CC_Chk_Grpledger.Items.Clear()
                lst.Clear()
                MySource.Clear()

                Try

                    Dim dbConnection As New OdbcConnection
                    Dim dt As New DataTable

                    Try

                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                        ' matches the process bitness. If the size is neither, the connection
                        ' keeps no connection string, Open throws and the outer Catch reports the
                        ' error.
                        If (IntPtr.Size = 4) Then

                            dbConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

                        ElseIf (IntPtr.Size = 8) Then

                            dbConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

                        End If

                    Catch ex As Exception
                    End Try

                    Dim query As String = ""
                    Dim GroupName As String = Nothing
                    Dim LedgerName As String = Nothing
                    GroupName = CC_Cbo_LoadGroup.SelectedItem.ToString

                    Try

                        GroupName = GroupName.Replace("&amp;", "")

                    Catch ex As Exception
                    End Try

                    LedgerName = Cbo_Extract_Parent.SelectedItem.ToString

                    Try

                        ' Ampersands in the parent name are sent written as &amp;, so a parent
                        ' named "A & B" is matched as "A &amp; B".
                        ' Cbo_Extract_Parent_SelectedIndexChanged applies the same rewrite when it
                        ' loads categories.
                        LedgerName = LedgerName.Replace("&", "&amp;")

                    Catch ex As Exception
                    End Try

                    query = "Select $Name as [Name] from AllCostCentre Where $Parent = ? And $Category = ?"

                    dbConnection.Open()
                    Try
                        Dim dbEtAdaptor As New OdbcDataAdapter(query, dbConnection)
                        ' ODBC binds "?" markers by position and ignores the parameter names, so
                        ' Parent must be added before Category to match the order in the WHERE
                        ' clause.
                        dbEtAdaptor.SelectCommand.Parameters.AddWithValue("Parent", LedgerName)
                        dbEtAdaptor.SelectCommand.Parameters.AddWithValue("Category", GroupName)
                        dbEtAdaptor.Fill(dt)
                    Finally
                        ' The Finally closes the connection even when Fill throws, and the
                        ' exception then reaches the Catch that shows it in a message box.
                        dbConnection.Close()
                    End Try

                    For Each r As DataRow In dt.Rows

                        ' Skips names already in the list, so a cost centre returned twice appears
                        ' once. A blank string compares equal to Nothing in VB, so empty names are
                        ' also skipped.
                        If CC_Chk_Grpledger.Items.Contains(r(0)) Then

                        Else

                            If r(0) = Nothing Then

                            Else

                                CC_Chk_Grpledger.Items.Add(r(0))
                                lst.Add(r(0))

                            End If

                        End If

                    Next

                Catch ex As Exception
                    MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try

            Else

                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False

                GlobalVariable1.STartProgressBar()
                CC_Chk_Grpledger.Items.Clear()
                lst.Clear()
                MySource.Clear()

                Try

                    Dim dbConnection As New OdbcConnection
                    Dim dt As New DataTable

                    Try

                        If (IntPtr.Size = 4) Then

                            dbConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

                        ElseIf (IntPtr.Size = 8) Then

                            dbConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

                        End If

                    Catch ex As Exception
                    End Try

                    Dim query As String = ""
                    Dim ItemName As String = Nothing

                    ItemName = CC_Cbo_LoadGroup.SelectedItem.ToString

                    query = "Select $Name as [Name] from AllCostCentre Where $Category = ?"

                    dbConnection.Open()
                    Try
                        Dim dbEtAdaptor As New OdbcDataAdapter(query, dbConnection)
                        dbEtAdaptor.SelectCommand.Parameters.AddWithValue("Category", ItemName)
                        dbEtAdaptor.Fill(dt)
                    Finally
                        dbConnection.Close()
                    End Try

                    For Each r As DataRow In dt.Rows

                        If CC_Chk_Grpledger.Items.Contains(r(0)) Then

                        Else

                            If r(0) = Nothing Then

                            Else

                                CC_Chk_Grpledger.Items.Add(r(0))
                                lst.Add(r(0))

                            End If

                        End If

                    Next

                Catch ex As Exception
                End Try

            End If

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Ticks or unticks every entry in CC_Chk_Grpledger to follow the select-all box. The helper
    ''' calls are wrapped so that any failure is ignored.
    ''' </summary>
    Private Sub CC_Chk_GrpSelectAll_CheckedChanged(sender As Object, e As EventArgs)

        Try

            If CC_Chk_GrpSelectAll.Checked Then

                GlobalVariable1.SelectAll(CC_Chk_Grpledger)

            Else

                GlobalVariable1.UnSelectAll(CC_Chk_Grpledger)

            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Clears only the visible list. The names added to lst by the category loader are left in
    ''' place.
    ''' </summary>
    Private Sub CC_Btn_Ext_Par_Clear_Click(sender As Object, e As EventArgs)
        CC_Chk_Grpledger.Items.Clear()
    End Sub

    ''' <summary>
    ''' Finds cost centres whose name contains the trimmed search text and lists them in
    ''' CC_Chk_Containing. The search text is kept in the ContainsLedger field.
    ''' </summary>
    Private Sub CC_Btn_LoadLedger_Click(sender As Object, e As EventArgs)

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' Text made only of spaces counts as empty. The user is prompted and nothing is queried.
        If Trim(CC_Txt_Containing.Text) = "" Then

            GlobalVariable1.EndProgressBar()
            MessageBox.Show("Please enter ledger name", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub

        End If

        GlobalVariable1.STartProgressBar()
        Thread.Sleep(3000)

        CC_Chk_Containing.Items.Clear()

        Try

            Dim dbConnection As New OdbcConnection
            Dim dt As New DataTable

            Try

                If (IntPtr.Size = 4) Then

                    dbConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

                ElseIf (IntPtr.Size = 8) Then

                    dbConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

                End If

            Catch ex As Exception
            End Try

            Dim query As String = ""

            ContainsLedger = Trim(CC_Txt_Containing.Text)

            ' Contains is a substring test, so the search "Sal" would match a name such as "Sales
            ' North".
            query = "Select $Name as [Name] from AllCostCentre Where $Name Contains ?"

            dbConnection.Open()
            Try
                Dim dbEtAdaptor As New OdbcDataAdapter(query, dbConnection)
                dbEtAdaptor.SelectCommand.Parameters.AddWithValue("Name", ContainsLedger)
                dbEtAdaptor.Fill(dt)
            Finally
                dbConnection.Close()
            End Try

            ' Duplicates and blank names are filtered the same way as in the category loader.
            ' Unlike that loader, this one does not touch lst.
            For Each r As DataRow In dt.Rows

                If CC_Chk_Containing.Items.Contains(r(0)) Then

                Else

                    If r(0) = Nothing Then

                    Else

                        CC_Chk_Containing.Items.Add(r(0))

                    End If

                End If

            Next

        Catch ex As Exception
        End Try

        ' Progress and host screen state are restored here whether or not the query failed,
        ' because the Catch above swallows errors.
        GlobalVariable1.EndProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub

    ''' <summary>
    ''' Mirrors the select-all checkbox onto every item of CC_Chk_Containing.
    ''' </summary>
    Private Sub CC_Chk_Con_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles CC_Chk_Con_SelectAll.CheckedChanged

        Try

            If CC_Chk_Con_SelectAll.Checked Then

                GlobalVariable1.SelectAll(CC_Chk_Containing)

            Else

                GlobalVariable1.UnSelectAll(CC_Chk_Containing)

            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the category combo for the newly chosen parent. It also empties the cost centre
    ''' list, lst and MySource, so results from the old parent cannot linger.
    ''' </summary>
    Private Sub Cbo_Extract_Parent_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_Extract_Parent.SelectedIndexChanged

        Try

            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            GlobalVariable1.STartProgressBar()
            Thread.Sleep(3000)

            CC_Cbo_LoadGroup.Items.Clear()
            CC_Cbo_LoadGroup.Items.Clear()
            CC_Chk_Grpledger.Items.Clear()

            lst.Clear()
            MySource.Clear()

            ' The placeholder goes in first so that it stays at index 0, ahead of the categories
            ' read from the query.
            CC_Cbo_LoadGroup.Items.Add("--Please select cost category--")

            Try

                Dim dbConnection As New OdbcConnection
                Dim dt As New DataTable

                Try

                    If (IntPtr.Size = 4) Then

                        dbConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

                    ElseIf (IntPtr.Size = 8) Then

                        dbConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

                    End If

                Catch ex As Exception
                End Try

                Dim query As String = ""
                Dim LedgerName As String = Nothing

                LedgerName = Cbo_Extract_Parent.SelectedItem.ToString

                Try

                    LedgerName = LedgerName.Replace("&", "&amp;")

                Catch ex As Exception
                End Try

                query = "Select $Category as [Category] from AllCostCentre Where $Parent = ?"

                dbConnection.Open()
                Try
                    Dim dbEtAdaptor As New OdbcDataAdapter(query, dbConnection)
                    dbEtAdaptor.SelectCommand.Parameters.AddWithValue("Parent", LedgerName)
                    dbEtAdaptor.Fill(dt)
                Finally
                    dbConnection.Close()
                End Try

                For Each r As DataRow In dt.Rows

                    ' Several cost centres under one parent can share a category, so the Contains
                    ' check keeps one entry per category. Blank categories are skipped.
                    If CC_Cbo_LoadGroup.Items.Contains(r(0)) Then

                    Else

                        If r(0) = Nothing Then

                        Else

                            CC_Cbo_LoadGroup.Items.Add(r(0))
                            lst.Add(r(0))

                        End If

                    End If

                Next

                Try

                    ' The suggestion list is built from lst, which at this point holds only this
                    ' parent's categories, because lst was cleared above and the placeholder was
                    ' never added to it.
                    Dim GroupSource As New AutoCompleteStringCollection
                    GroupSource.AddRange(lst.ToArray)

                    CC_Cbo_LoadGroup.AutoCompleteCustomSource = GroupSource
                    CC_Cbo_LoadGroup.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    CC_Cbo_LoadGroup.AutoCompleteSource = AutoCompleteSource.CustomSource

                Catch ex As Exception
                End Try

                ' Selecting index 0 leaves the placeholder showing, so no category is chosen until
                ' the user picks one.
                CC_Cbo_LoadGroup.SelectedIndex = 0

            Catch ex As Exception
            End Try

            GlobalVariable1.EndProgressBar()

        Catch ex As Exception
        End Try

        ' Screen updating and alerts are turned back on outside the outer Try, so they are
        ' restored even if the load above failed.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub

    ''' <summary>
    ''' ShowDialog blocks until the criteria form closes. Only then is GlobalVariable1.Ext_Qry
    ''' copied into Txt_Criteria.
    ''' </summary>
    Private Sub CC_Btn_criteria_Click(sender As Object, e As EventArgs)

        Dim frm As New Frm_DayBookcriteria
        frm.ShowDialog()
        Txt_Criteria.Text = GlobalVariable1.Ext_Qry


    End Sub

    Private Sub CC_Btn_Clear_Click(sender As Object, e As EventArgs)
        Txt_Criteria.Text = ""
    End Sub

    ''' <summary>
    ''' Checking the box selects every voucher type and unchecking it clears them. The two branches
    ''' together cover both states.
    ''' </summary>
    Private Sub Chk_Vch_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Vch_SelectAll.CheckedChanged

        If Chk_Vch_SelectAll.Checked = True Then

            GlobalVariable1.SelectAll(CC_Chk_Ext_VchType)

        ElseIf Chk_Vch_SelectAll.Checked = False Then

            GlobalVariable1.UnSelectAll(CC_Chk_Ext_VchType)

        End If

    End Sub

    ''' <summary>
    ''' The voucher type list and its select-all box are shown only while the "select" option is on.
    ''' The list is emptied and reloaded through SpecificVchTypeIn_CostCategoryTab on every change
    ''' of this radio button, whether it was checked or unchecked.
    ''' </summary>
    Private Sub CC_Rb_Ext_Select_CheckedChanged(sender As Object, e As EventArgs) Handles CC_Rb_Ext_Select.CheckedChanged
        If CC_Rb_Ext_Select.Checked Then
            CC_Chk_Ext_VchType.Visible = True
            Chk_Vch_SelectAll.Visible = True
        Else
            CC_Chk_Ext_VchType.Visible = False
            Chk_Vch_SelectAll.Visible = False
        End If
        Try
            CC_Chk_Ext_VchType.Items.Clear()
            SpecificVchTypeIn_CostCategoryTab()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Fills both CC_Cbo_LedgerName and CC_Chk_SelectLedger with every cost centre name, in query
    ''' order, with duplicates and blanks skipped. The names also go into lst and MySource for
    ''' autocomplete.
    ''' </summary>
    Private Sub LoadCostCentre()

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        GlobalVariable1.STartProgressBar()
        Thread.Sleep(3000)

        CC_Cbo_LedgerName.Items.Clear()
        CC_Chk_SelectLedger.Items.Clear()
        lst.Clear()
        MySource.Clear()
        ' Only the combo gets the placeholder, so the combo's item indexes run one ahead of the
        ' checked list's indexes. For example, the first name is at index 1 in the combo and at
        ' index 0 in CC_Chk_SelectLedger.
        CC_Cbo_LedgerName.Items.Add("--Please Select Parent Name--")

        Try

            Dim dbConnection As New OdbcConnection
            Dim dt As New DataTable

            Try

                If (IntPtr.Size = 4) Then

                    dbConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

                ElseIf (IntPtr.Size = 8) Then

                    dbConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

                End If

            Catch ex As Exception
            End Try

            Dim query As String = ""

            query = "Select $Name as [Name] from AllCostCentre"

            dbConnection.Open()
            Try
                Dim dbEtAdaptor As New OdbcDataAdapter(query, dbConnection)
                dbEtAdaptor.Fill(dt)
            Finally
                dbConnection.Close()
            End Try

            For Each r As DataRow In dt.Rows

                If CC_Cbo_LedgerName.Items.Contains(r(0)) Then

                Else

                    If r(0) = Nothing Then

                    Else

                        CC_Cbo_LedgerName.Items.Add(r(0))
                        CC_Chk_SelectLedger.Items.Add(r(0))
                        lst.Add(r(0))

                    End If

                End If

            Next

            Try

                ' MySource was cleared above, so repeated loads do not pile up duplicate
                ' suggestions.
                MySource.AddRange(lst.ToArray)

                CC_Cbo_LedgerName.AutoCompleteCustomSource = MySource
                CC_Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                CC_Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource

            Catch ex As Exception
            End Try

            CC_Cbo_LedgerName.SelectedIndex = 0

        Catch ex As Exception
        End Try

        GlobalVariable1.EndProgressBar()

        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub

    ''' <summary>
    ''' Requests voucher type statistics as XML through GlobalVariable1.Response_TallyRequest,
    ''' cleans the reply and collects the AUDITSTATNAME values. The names are listed in
    ''' CC_Chk_Ext_VchType only when the "select" option is on.
    ''' </summary>
    Private Sub AllLedger()

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try

            Dim str As String = Nothing

            GlobalVariable1.RequestXML = Nothing
            GlobalVariable1.STartProgressBar()

            Thread.Sleep(3000)

            Try

                ' The request envelope is stored on GlobalVariable1 rather than passed as an
                ' argument, so it must be set before Response_TallyRequest is called.
                GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>VchType Statistics</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" + ControlChars.Quote + "VchType Statistics" + ControlChars.Quote + " ISMODIFY=" + ControlChars.Quote + "Yes" + ControlChars.Quote + "></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                str = Nothing
                str = GlobalVariable1.Response_TallyRequest()

                Try

                    ' Every "?" in the reply is removed before parsing. A Nothing reply throws
                    ' here, but the error is swallowed and the check further down ends the load.
                    str = str.Replace("?", "")

                Catch ex As Exception

                End Try

                Try

                    GlobalVariable1.HttpReplace()

                Catch ex As Exception
                End Try

            Catch EXP As Exception

                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & EXP.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub

            End Try

            Try

                GlobalVariable1.HttpReplace()

            Catch ex As Exception
            End Try

            If str = Nothing Then

                GlobalVariable1.EndProgressBar()
                Exit Sub

            End If

            Try
                Dim my_str As String = str
                ' Removes encoded carriage returns, line feeds and `&quot;` entities from the raw
                ' response. This keeps each voucher type name on one line and free of quote marks.
                Dim myRegex As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                Dim NewString As String = myRegex.Replace(my_str, "")
                str = NewString

            Catch ex As Exception
            End Try

            Try

                ' Character U+0005 is replaced with a space before the text is parsed.
                str = str.Replace(ChrW(&H5), " ")

            Catch ex As Exception
            End Try

            Try

                Dim xDoc As XmlDocument = New XmlDocument
                Dim xNode As XmlNodeList
                Dim xSubNode As XmlNodeList
                Dim InnerXMLNode As String = Nothing
                Dim myArrayList As New ArrayList
                Dim Field As String = Nothing

                Try

                    ' If the cleaned text still does not parse, GetNewXMLFile is given the text
                    ' and the document is then loaded from test_Db.XML under pfFolderPath instead.
                    xDoc.Load(New StringReader(str))

                Catch ex As Exception

                    GetNewXMLFile(str)
                    xDoc.Load(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")

                End Try

                ' An absolute path selects the root only, so this returns one node when the root
                ' is ENVELOPE and none otherwise. That keeps myArrayList aligned with the index i
                ' used below.
                xNode = xDoc.DocumentElement.SelectNodes("/ENVELOPE")


                Dim Ext_Ledger As New ArrayList

                For Each xn As XmlNode In xNode

                    Dim count_table_Leadger As Integer = 0

                    xSubNode = xn.SelectNodes("AUDITSTATNAME")


                    For Each xns As XmlNode In xSubNode

                        Try

                            InnerXMLNode = xns.InnerText

                            myArrayList.Add(InnerXMLNode)

                        Catch ex As Exception
                        End Try

                    Next

                    If CC_Rb_Ext_Select.Checked = True Then

                        For i As Integer = 0 To xSubNode.Count - 1

                            Try

                                ' Only an exact lowercase "payroll" is recapitalised. Other
                                ' spellings are added as they came.
                                If myArrayList(i) = LCase("payroll") Then

                                    myArrayList(i) = "Payroll"

                                End If

                                CC_Chk_Ext_VchType.Items.Add(myArrayList(i))

                            Catch ex As Exception

                            End Try

                        Next

                    End If

                Next

                ' In "all" mode nothing is listed, so an empty reply is not treated as an error.
                ' In "select" mode an empty list stops the load with a message.
                If CC_Rb_Ext_All.Checked = True Then

                ElseIf CC_Rb_Ext_Select.Checked = True Then

                    If CC_Chk_Ext_VchType.Items.Count = 0 Then

                        GlobalVariable1.EndProgressBar()
                        MessageBox.Show("There are no voucher types for the specified period.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub

                    End If

                End If

                GlobalVariable1.EndProgressBar()

            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

        Catch EX As Exception

            ' Any error not caught by an inner handler restores the progress bar and host state
            ' before showing the message.
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(EX.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            GlobalVariable1.EndProgressBar()
            Exit Sub

        End Try

    End Sub


End Class
