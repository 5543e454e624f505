' Fills the ledger-selection controls of the cost-centre form from accounting data, over an XML
' request and over ODBC queries. The button and list handlers load ledgers, open the criteria
' dialog and keep checkboxes in step. M_Ext_AllLedger reads voucher type names from an XML
' response into M_Chk_Ext_VchType. M_LoadPrimaryGroup fills the primary-group combo, and
' M_LoadValidLedgerGroup loads ledgers whose parent is in DB_PriGrp_List. The loaders share the
' progress bar, the Excel ScreenUpdating and DisplayAlerts flags, and the lists lst, lst1,
' MySource and MySource1, each of which is cleared before it is refilled.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Tab
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.Logging
Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools.Ribbon
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Linq.Expressions
Imports System.Security.Principal
Imports System.Xml.XPath
Imports System.Data.Odbc
Imports System.Net.Http
Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Any error from loading the ledgers is shown in a message.
    ''' </summary>
    Private Sub M_Btn_LoadLedger_Click(sender As Object, e As EventArgs) Handles M_Btn_LoadLedger.Click
        Try
            ' Any exception raised while loading stops here and is shown as a message, so it never
            ' reaches the form.
            Call M_LoadContainsLedger()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' When exactly one item ends up checked, M_Chk_Ledgerwise is cleared; after unselecting, zero
    ''' checked items also clear it. With more than one item checked, M_Chk_Ledgerwise is left as it
    ''' was.
    ''' </summary>
    Private Sub M_Chk_Con_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles M_Chk_Con_SelectAll.CheckedChanged
        If M_Chk_Con_SelectAll.Checked = True Then
            SelectAll(M_Chk_Containing)
            If M_Chk_Containing.CheckedItems.Count > 1 Then
            ElseIf M_Chk_Containing.CheckedItems.Count = 1 Then
                M_Chk_Ledgerwise.Checked = False
            End If
        Else
            UnSelectAll(M_Chk_Containing)
            If M_Chk_Containing.CheckedItems.Count > 1 Then
            ElseIf M_Chk_Containing.CheckedItems.Count = 1 Then
                M_Chk_Ledgerwise.Checked = False
            ElseIf M_Chk_Containing.CheckedItems.Count = 0 Then
                M_Chk_Ledgerwise.Checked = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' The dialog's result is not checked, so whatever Ext_Qry holds when the modal dialog closes
    ''' is copied into the text box, even after a cancel.
    ''' </summary>
    Private Sub M_Btn_criteria_Click(sender As Object, e As EventArgs) Handles M_Btn_criteria.Click
        Dim criteriaForm As New Frm_DayBookcriteria
        criteriaForm.ShowDialog()
        M_Txt_Criteria.Text = Ext_Qry
    End Sub
    Private Sub M_Btn_Clear_Click(sender As Object, e As EventArgs) Handles M_Btn_Clear.Click
        M_Txt_Criteria.Text = ""
    End Sub
    ''' <summary>
    ''' Every item in M_Chk_SelectLedger whose text matches the chosen name is checked and selected;
    ''' other items are never unchecked. If nothing is selected, the exception is swallowed and
    ''' nothing changes.
    ''' </summary>
    Private Sub M_Cbo_LedgerName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles M_Cbo_LedgerName.SelectedIndexChanged
        Try

            Dim selectedval As String
            selectedval = M_Cbo_LedgerName.SelectedItem.ToString()
            For i As Integer = 0 To M_Chk_SelectLedger.Items.Count - 1 Step 1
                If selectedval = M_Chk_SelectLedger.Items(i).ToString() Then
                    M_Chk_SelectLedger.SetItemCheckState(i, CheckState.Checked)
                    M_Chk_SelectLedger.SetSelected(i, True)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Sends a voucher-type statistics request, cleans the reply text, parses it as XML and lists
    ''' each AUDITSTATNAME value. The Excel flags and the progress bar are restored on every exit
    ''' path.
    ''' </summary>
    Private Sub M_Ext_AllLedger()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            Dim MKVText As String
            MKVText = Nothing
            RequestXML = Nothing
            STartProgressBar()
            Try
                ' RequestXML is a shared field, and it is assigned before Response_TallyRequest is
                ' called.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>VchType Statistics</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""VchType Statistics"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                MKVText = Nothing
                MKVText = Response_TallyRequest()
                Try
                    ' If the response is Nothing, Replace throws; the error is ignored and the
                    ' Nothing check further down ends the method.
                    MKVText = MKVText.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    ' HttpReplace runs here and again after this block, and its failures are
                    ' ignored both times.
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
            ' In VB a string compared with Nothing is also equal when it is empty, so an empty
            ' response exits quietly as well.
            If MKVText = Nothing Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            Else
                Try
                    Dim sString As String
                    sString = MKVText
                    ' Encoded line breaks and &quot; are removed before parsing. Quote marks
                    ' inside voucher type names are therefore lost from the listed names.
                    Dim removeTagRegEx = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result = removeTagRegEx.Replace(sString, "")
                    MKVText = result
                Catch ex As Exception

                End Try
                Try
                    ' Character 5 is a control character that XML 1.0 does not allow, so it is
                    ' replaced with a space to let the text parse.
                    MKVText = MKVText.Replace(ChrW(5), " ")
                Catch ex As Exception

                End Try
                Try

                    Dim mdlXmlDoc As Xml.XmlDocument = New Xml.XmlDocument()
                    Try
                        ' If the response will not parse from memory, GetNewXMLFile is called and
                        ' test_Db.XML under pfFolderPath is loaded instead. A failure there is
                        ' reported by the catch below.
                        mdlXmlDoc.Load(New StringReader(MKVText))
                    Catch ex As Exception
                        GetNewXMLFile(MKVText)
                        mdlXmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    End Try
                    ' An absolute path matches only the document element, so this loop runs at
                    ' most once. That is why index i, starting at 0, lines up with currentmodel.
                    Dim modelnodes As XmlNodeList = mdlXmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                    Dim str As String = Nothing
                    Dim currentmodel As New ArrayList
                    Dim setmodel As String = Nothing
                    Dim currentserial As New ArrayList
                    For Each mnode As XmlNode In modelnodes
                        Dim mcols As Integer = 0
                        Dim modelNodeList As XmlNodeList = mnode.SelectNodes("AUDITSTATNAME")
                        For Each modelnode As XmlNode In modelNodeList
                            Try
                                str = modelnode.InnerText
                                currentmodel.Add(str)
                            Catch ex As Exception

                            End Try
                        Next
                        ' Names are added only in Select mode, and the list is not cleared here
                        ' first, so items already present stay.
                        If M_Rb_Ext_Select.Checked = True Then

                            For i As Integer = 0 To modelNodeList.Count - 1 Step 1
                                Try
                                    M_Chk_Ext_VchType.Items.Add(currentmodel.Item(i))
                                Catch ex As Exception

                                End Try
                            Next
                        End If
                    Next
                    ' In All mode the names are read but go into no control.
                    If M_Rb_Ext_All.Checked = True Then

                    ElseIf M_Rb_Ext_Select.Checked = True Then
                        ' In Select mode an empty list means the response held no AUDITSTATNAME
                        ' entries; the user is told and the method exits.
                        If M_Chk_Ext_VchType.Items.Count = 0 Then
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
            End If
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
    ''' Queries primary groups from a source chosen by the checked radio button and fills the combo
    ''' and its autocomplete list. If no radio button is checked, the combo holds only the two fixed
    ''' entries.
    ''' </summary>
    Private Sub M_LoadPrimaryGroup()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        STartProgressBar()
        M_Cb_PrimaryGroupList.Items.Clear()
        lst1.Clear()
        MySource1.Clear()
        ' Index 0 is the prompt entry and index 1 is "All", so loaded group names start at index
        ' 2.
        M_Cb_PrimaryGroupList.Items.Add("--Please Select Pri.Group--")
        M_Cb_PrimaryGroupList.Items.Add("All")
        If M_Rb_All_Ledgers.Checked = True Then
            Try
                Dim proTallyConnection = New Odbc.OdbcConnection
                Dim propTable = New DataTable
                Try
                    ' The pointer size picks the data source that matches the process: 4 bytes for
                    ' 32-bit, 8 bytes for 64-bit.
                    If (IntPtr.Size = 4) Then
                        proTallyConnection = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf (IntPtr.Size = 8) Then
                        proTallyConnection = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim str As String
                str = ""
                ' Keeps only groups with an opening balance, a current-year balance, or cash
                ' flowing in or out.
                str = "Select $_PrimaryGroup From Groups Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                ' Open sits outside the inner Try, so a connection failure lands in the empty
                ' outer Catch. The combo then keeps only its two fixed entries, and no error is
                ' shown.
                proTallyConnection.Open()
                Try
                    Dim dataAdapter As New Odbc.OdbcDataAdapter(str, proTallyConnection)
                    dataAdapter.Fill(propTable)
                Finally
                    ' Finally closes the connection even when Fill throws.
                    proTallyConnection.Close()
                End Try
                For Each row As DataRow In propTable.Rows
                    ' Items.Contains skips names the combo already has, because the query returns
                    ' one row per group and repeats are common. Values that compare equal to
                    ' Nothing are also skipped.
                    If M_Cb_PrimaryGroupList.Items.Contains(row(0)) Then
                        Continue For
                    Else
                        If row(0) = Nothing Then
                        Else
                            M_Cb_PrimaryGroupList.Items.Add(row(0))
                            lst1.Add(row(0))
                        End If
                        Continue For
                    End If

                Next
                Try
                    ' lst1 collects the same names as the combo and feeds the SuggestAppend
                    ' autocomplete through MySource1.
                    MySource1.AddRange(lst1.ToArray)
                    M_Cb_PrimaryGroupList.AutoCompleteCustomSource = MySource1
                    M_Cb_PrimaryGroupList.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    M_Cb_PrimaryGroupList.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception

                End Try
                ' Leaves the prompt entry showing rather than a group.
                M_Cb_PrimaryGroupList.SelectedIndex = 0
            Catch ex As Exception
            End Try
        ElseIf M_Rb_Exp_Ledgers.Checked = True Then
            Try
                Dim proTallyConnection = New Odbc.OdbcConnection
                Dim propTable = New DataTable
                Try
                    If (IntPtr.Size = 4) Then
                        proTallyConnection = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf (IntPtr.Size = 8) Then
                        proTallyConnection = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim str As String
                str = ""
                ' Same steps as the branch above, but reads only from LedgerUnderExpensesGroup.
                str = "Select $_PrimaryGroup From LedgerUnderExpensesGroup Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                proTallyConnection.Open()

                Try
                    Dim dataAdapter As New Odbc.OdbcDataAdapter(str, proTallyConnection)
                    dataAdapter.Fill(propTable)
                Finally
                    proTallyConnection.Close()
                End Try
                For Each row As DataRow In propTable.Rows
                    If M_Cb_PrimaryGroupList.Items.Contains(row(0)) Then
                        Continue For
                    Else
                        If row(0) = Nothing Then
                        Else
                            M_Cb_PrimaryGroupList.Items.Add(row(0))
                            lst1.Add(row(0))
                        End If
                        Continue For
                    End If

                Next
                Try
                    MySource1.AddRange(lst1.ToArray)
                    M_Cb_PrimaryGroupList.AutoCompleteCustomSource = MySource1
                    M_Cb_PrimaryGroupList.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    M_Cb_PrimaryGroupList.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception

                End Try
                M_Cb_PrimaryGroupList.SelectedIndex = 0
            Catch ex As Exception

            End Try
        ElseIf Rb_MonthlyRevenue.Checked = True Then
            Try
                Dim proTallyConnection = New Odbc.OdbcConnection
                Dim propTable = New DataTable
                Try
                    If (IntPtr.Size = 4) Then
                        proTallyConnection = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf (IntPtr.Size = 8) Then
                        proTallyConnection = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim str As String
                str = ""
                ' Limits the result to the six income, expense, purchase and sales primary groups.
                ' Each must also have a non-zero balance or cash flow.
                str = "Select $_PrimaryGroup From ListofAllLedgers Where " & _
                    "($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts')" & _
                    " And ($OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0)"
                proTallyConnection.Open()

                Try
                    Dim dataAdapter As New Odbc.OdbcDataAdapter(str, proTallyConnection)
                    dataAdapter.Fill(propTable)
                Finally
                    proTallyConnection.Close()
                End Try
                For Each row As DataRow In propTable.Rows
                    If M_Cb_PrimaryGroupList.Items.Contains(row(0)) Then
                        Continue For
                    Else
                        If row(0) = Nothing Then
                        Else
                            M_Cb_PrimaryGroupList.Items.Add(row(0))
                            lst1.Add(row(0))
                        End If
                        Continue For
                    End If
                Next
                Try
                    MySource1.AddRange(lst1.ToArray)
                    M_Cb_PrimaryGroupList.AutoCompleteCustomSource = MySource1
                    M_Cb_PrimaryGroupList.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    M_Cb_PrimaryGroupList.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception

                End Try
                M_Cb_PrimaryGroupList.SelectedIndex = 0
            Catch ex As Exception

            End Try
        End If
        EndProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Builds an Or filter on $Parent from DB_PriGrp_List, queries the matching ledger names, and
    ''' fills M_Chk_Grpledger, lst and MySource.
    ''' </summary>
    Private Sub M_LoadValidLedgerGroup()
        '**Export Valid Ledger Under Selected Group.
        STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Three controls are cleared, but only M_Chk_Grpledger is refilled below.
        M_Cbo_LedgerName.Items.Clear()
        M_Chk_Grpledger.Items.Clear()
        M_Cbo_LoadGroup.Items.Clear()
        lst.Clear()
        MySource.Clear()
        Dim propTable As DataTable
        Dim proTallyConnection As Odbc.OdbcConnection
        Dim parent As String
        parent = ""
        ' DB_PriGrp_List needs at least one entry. With none, parent stays empty, the query below
        ' fails and its error is shown.
        For i = 0 To DB_PriGrp_List.Count - 1 Step 1
            Dim mg As String
            mg = Nothing
            mg = DB_PriGrp_List.Item(i).ToString()
            ' Names containing a dot are matched with Contains; the others use equality. For
            ' example, ["Sundry Debtors", "Sch.A"] builds $Parent = "Sundry Debtors" Or $Parent
            ' Contains "Sch.A" Or  with a trailing " Or ".
            If mg.Contains(".") Then
                parent = parent & "$Parent Contains " & Chr(34) & mg & Chr(34) & " Or "
            Else
                parent = parent & "$Parent = " & Chr(34) & mg & Chr(34) & " Or "
            End If
        Next
        ' The four trims remove the trailing " Or " one piece at a time: space, r, O, space. They
        ' stop at the closing quote of the last name, so that name is never cut.
        parent = parent.TrimEnd(" ")
        parent = parent.TrimEnd("r")
        parent = parent.TrimEnd("O")
        parent = parent.TrimEnd(" ")

        Try
            proTallyConnection = New Odbc.OdbcConnection
            propTable = New DataTable
            Try
                If (IntPtr.Size = 4) Then
                    proTallyConnection = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf (IntPtr.Size = 8) Then
                    proTallyConnection = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Dim str As String
            str = ""
            ' Assumes the filter is non-empty and closed; the names are put in double quotes
            ' without escaping.
            str = "Select $Name as [Name] from ListofAllLedgers Where " & parent & ""
            proTallyConnection.Open()
            Try
                Dim dataAdapter As New Odbc.OdbcDataAdapter(str, proTallyConnection)
                dataAdapter.Fill(propTable)
            Finally
                proTallyConnection.Close()
            End Try
            For Each row As DataRow In propTable.Rows
                ' Duplicate names and values that compare equal to Nothing are skipped, as in the
                ' primary-group loader.
                If M_Chk_Grpledger.Items.Contains(row(0)) Then
                    Continue For
                Else
                    If row(0) = Nothing Then
                    Else
                        M_Chk_Grpledger.Items.Add(row(0))
                        lst.Add(row(0))
                    End If
                    Continue For
                End If
            Next
            Try
                ' MySource receives the loaded names, but no control is bound to it in this
                ' method.
                MySource.AddRange(lst.ToArray)
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' Unlike M_LoadPrimaryGroup, connection and query errors here are shown to the user.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        EndProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

End Class
