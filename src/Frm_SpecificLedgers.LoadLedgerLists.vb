' Fills the form's ledger picker, a combo box and a checked list, from one of two sources, and
' keeps the two controls in step. LoadValidLedger queries a DSN-based ODBC source through ADODB
' and pours the recordset into a scratch Excel sheet with a QueryTable. It then copies the name
' column to the clipboard and splits it into lines. LoadLedger instead builds an XML export
' request for the Trial Balance report and reads each DSPACCNAME node's DSPDISPNAME. Both clear
' the controls, lst and MySource, seed index 0 with a prompt, turn Excel screen updating and
' alerts off for the run, and build autocomplete from lst at the end.
Imports Microsoft.Office.Interop
Imports PRISAREX_PF
Imports System.Xml
Imports System.IO
Imports Newtonsoft.Json.Linq
Imports System.Net.Http
Imports System.Windows.Forms.ComboBox

Partial Public Class Frm_SpecificLedgers
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every run starts from empty controls, so a reload never appends to an earlier list. The
    ''' prompt added here is the item that SelectedIndex 0 points to later.
    ''' </summary>
    Public Sub LoadValidLedger()
        STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Cbo_LedgerName.Items.Clear()
        Chk_SelectLedger.Items.Clear()
        lst.Clear()
        MySource.Clear()
        Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")
        Dim ODBCConnection As Object = Nothing
        Dim ODBCRecordSet As Object = Nothing
        Try
            Dim Temp As String = Nothing
            Dim Group As String = Nothing
            Dim ListOfLedgers As String = Nothing
            ' The alias makes each query return a single column headed Name. The same string is
            ' used in all three SELECT statements below.
            Dim LedgerName As String = "$Name as [Name]"
            ListOfLedgers = "ListofAllLedgers"
            Dim Query As Microsoft.Office.Interop.Excel.QueryTable
            Dim l As Integer
            Try
                ' IntPtr.Size gives the process bitness: 4 bytes for 32-bit, 8 for 64-bit. The DSN
                ' of matching bitness is opened because an ODBC driver must match the process. For
                ' any other size no connection is opened.
                If IntPtr.Size = 4 Then
                    ODBCConnection = CreateObject("ADODB.Connection")
                    ODBCConnection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    ODBCConnection = CreateObject("ADODB.Connection")
                    ODBCConnection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Exit Sub still runs the Finally block but skips the flag restore at the end of
                ' the method, so the Excel flags are restored here before leaving.
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            l = 1

            Try
                ODBCRecordSet = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, a client-side cursor. Each Open below passes cursor type 1
                ' (adOpenKeyset) and lock type 3 (adLockOptimistic).
                ODBCRecordSet.CursorLocation = 3

                ' With the group filter on and All chosen, the query is the same as with the
                ' filter off: ledgers with a non-zero opening balance, year balance, cash inflow
                ' or cash outflow. Any other group restricts by $_PrimaryGroup alone, with no
                ' balance test.
                If Chk_PrimaryGroup.Checked = True Then
                    Temp = Nothing
                    ' If no group is selected, SelectedItem is Nothing and ToString throws. That
                    ' lands in the not-open message below.
                    Temp = Cb_PrimaryGroupList.SelectedItem.ToString
                    If Temp = "All" Then
                        ODBCRecordSet.Open("Select " & LedgerName & " From  " & ListOfLedgers & " Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0", ODBCConnection, 1, 3)
                    Else
                        ' Single quotes are doubled, so a group named Director's Loan becomes
                        ' 'Director''s Loan' inside the literal.
                        ODBCRecordSet.Open("Select " & LedgerName & " From  " & ListOfLedgers & " Where $_PrimaryGroup = '" & Temp.Replace("'", "''") & "'", ODBCConnection, 1, 3)
                    End If

                Else
                    ODBCRecordSet.Open("Select " & LedgerName & " From  " & ListOfLedgers & " Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0", ODBCConnection, 1, 3)
                End If

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try


            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            ' The recordset lands on a newly added sheet. Renaming it fails if a sheet named
            ' Ledgers already exists, and the default name is then kept.
            Dim TempSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledgers"
            Catch ex As Exception
            End Try
            With Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index)
                ' The QueryTable takes the open recordset as its connection. On Refresh it writes
                ' the header and one row per ledger starting at A1. The connection is closed only
                ' after Refresh has pulled the rows.
                Query = .QueryTables.Add(Connection:=ODBCRecordSet, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                Query.Refresh()
                ODBCConnection.Close()
                ODBCConnection = Nothing
            End With
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                ' Every $ is removed from the header row, from A1 to its last filled cell, and
                ' then A1 is overwritten with Name.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                LedgerName = "$Name as [Name]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"

                ' The cells from A2 down to the last contiguous filled cell hold the names.
                ' Copying them puts the names on the clipboard as text, one per line, and that
                ' text is how the list is read back.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()

                Globals.ThisAddIn.Application.Selection.Copy()
                Dim clipboardValue As String = Clipboard.GetText()
                Try
                    ' Double quotes are removed. Trim drops the trailing line break, so the split
                    ' does not end with an empty entry.
                    clipboardValue = clipboardValue.Replace("""", "").Trim
                    HttpReplace()
                Catch ex As Exception

                End Try
                Try
                    ' An empty clipboard skips list building and jumps straight to selecting the
                    ' prompt.
                    If clipboardValue = Nothing Then
                        GoTo Err_Ledger
                    End If
                    ' Splitting on Environment.NewLine turns "Cash" & vbCrLf & "Bank" into two
                    ' entries. A line already in the combo is skipped, including one equal to the
                    ' prompt text, and empty lines are dropped. Each name therefore appears once
                    ' in the combo, the checked list and lst.
                    Dim Lines As String() = clipboardValue.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                    For Each Line As String In Lines
                        If Cbo_LedgerName.Items.Contains(Line) Then
                        ElseIf Line = Nothing Then
                        Else
                            Chk_SelectLedger.Items.Add(Line)
                            Cbo_LedgerName.Items.Add(Line)
                            lst.Add(Line)
                        End If
                    Next

                    Try
                        ' Autocomplete suggests and appends from the same names the combo lists.
                        MySource.AddRange(lst.ToArray)
                        Cbo_LedgerName.AutoCompleteCustomSource = MySource
                        Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
                    Catch ex As Exception
                    End Try
Err_Ledger:
                    ' Selecting index 0 leaves the combo on the prompt. It also raises
                    ' SelectedIndexChanged, whose search finds no matching ledger.
                    Cbo_LedgerName.SelectedIndex = 0

                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The scratch sheet added above is selected and deleted with alerts off, so
                ' no confirmation prompt appears.
                TempSheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()

                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
                ' On a failure after the sheet was added, the scratch sheet is removed and the
                ' Excel flags are restored before the message is shown.
                TempSheet.Delete()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Try
                ' State 1 is adStateOpen, so only objects still open are closed. Errors while
                ' closing are swallowed so that cleanup cannot replace the earlier outcome.
                If ODBCRecordSet IsNot Nothing AndAlso ODBCRecordSet.State = 1 Then ODBCRecordSet.Close()
                If ODBCConnection IsNot Nothing AndAlso ODBCConnection.State = 1 Then ODBCConnection.Close()
            Catch ex As Exception
            End Try
        End Try

        ' Reached after success or a handled error. The Exit Sub paths do not reach it and restore
        ' the flags themselves.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Builds the same lists from an XML report export instead of ODBC, with no scratch sheet, and
    ''' leaves the combo on the prompt.
    ''' </summary>
    Private Sub LoadLedger()
        STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Cbo_LedgerName.Items.Clear()
        Chk_SelectLedger.Items.Clear()
        lst.Clear()
        MySource.Clear()
        Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")
        Dim sResponse As String = Nothing

        RequestXML = Nothing
        Try
            ' The request exports the Trial Balance exploded ledger-wise with transactions shown.
            ' It adds formula ABC as a collection filter that keeps only ledgers whose TBalCredits
            ' or TBalDebits is above zero.
            RequestXML = "<ENVELOPE><HEADER>" &
                "<VERSION>1</VERSION>" &
                "<TALLYREQUEST>Export</TALLYREQUEST>" &
                "<TYPE>Data</TYPE>" &
                "<ID>Trial Balance</ID>" &
                "</HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                "<DSPShowOpening>No</DSPShowOpening>" &
                "<DSPShowClosing>No</DSPShowClosing>" &
                "<DSPShowTrans>Yes</DSPShowTrans>" &
                "<DSPShowNett>No</DSPShowNett>" &
                "<DSPShowPerc>No</DSPShowPerc>" &
                "<DSPShowAllAccounts>No</DSPShowAllAccounts>" &
                "</STATICVARIABLES><TDL><TDLMESSAGE>" &
                "<REPORT NAME=""Trial Balance"" ISMODIFY=""Yes""><ADD>SET: ExplodeFlag :""Yes""</ADD><ADD>SET: IsLedgerWise :""Yes""</ADD>" &
                "<LOCAL>Collection:Default:Add:Fetch:TBalDebits,TBalCredits</LOCAL>" &
                "<LOCAL>Collection:Default:Add:Filter:ABC</LOCAL>" &
                "</REPORT><SYSTEM TYPE=""Formulae"" NAME=""ABC"" ISMODIFY=""No"" ISFIXED=""No"" ISINTERNAL=""No"">" &
                "$TBalCredits>0 OR $TBalDebits >0</SYSTEM></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            sResponse = Nothing

            ' An exception while building or fetching the reply is shown with its message, and the
            ' method jumps straight to exiterr.
            sResponse = Response_TallyRequest()
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            GoTo exiterr
        End Try

        Try
            HttpReplace()
        Catch ex As Exception
        End Try

        ' A missing or empty reply ends the method quietly, without a message.
        If sResponse = Nothing Then
            EndProgressBar()
            GoTo exiterr
        End If

        Try
            ' Encoded line breaks, both as pairs and singly, are stripped so that names carry no
            ' break characters. Character code 5 becomes a space before parsing.
            sResponse = sResponse.Replace("&#13;&#10;", "")
        Catch ex As Exception
        End Try
        Try
            sResponse = sResponse.Replace("&#10;", "")
        Catch ex As Exception
        End Try
        Try
            sResponse = sResponse.Replace("&#13;", "")
        Catch ex As Exception
        End Try
        Try
            sResponse = sResponse.Replace(Chr(5), " ")
        Catch ex As Exception
        End Try
        Try
            Dim xmlDoc As New XmlDocument
            Try
                ' If the text does not parse, GetNewXMLFile is given the reply and the document is
                ' loaded from test_Db.XML under pfFolderPath instead. A failure there falls to the
                ' outer handler.
                xmlDoc.Load(New StringReader(sResponse))
            Catch ex As Exception
                GetNewXMLFile(sResponse)
                xmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
            End Try

            ' Each DSPACCNAME child of the ENVELOPE root yields one ledger from its DSPDISPNAME
            ' text. Unlike the ODBC path, repeated names are not filtered, and a node without
            ' DSPDISPNAME throws to the warning below.
            Dim NodeList As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
            For Each Node As XmlNode In NodeList
                Dim BodyNodes As XmlNodeList = Node.SelectNodes("DSPACCNAME")
                For Each PrimaryGroup As XmlNode In BodyNodes
                    LedgerName = PrimaryGroup.SelectSingleNode("DSPDISPNAME").InnerText

                    Chk_SelectLedger.Items.Add(LedgerName)
                    lst.Add(LedgerName)
                Next
            Next

            Try
                ' Names are added after the prompt, so combo index i+1 holds lst item i and
                ' checked-list item i.
                Dim StopIndex As Integer = lst.Count
                For i = 0 To StopIndex - 1
                    Cbo_LedgerName.Items.Add(lst.Item(i))
                Next

                MySource.AddRange(lst.ToArray)
                Cbo_LedgerName.AutoCompleteCustomSource = MySource
                Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
            Catch ex As Exception
            End Try

            Cbo_LedgerName.SelectedIndex = 0
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            GoTo exiterr
        End Try
' Every path ends here (success, error or empty reply), turning Excel screen updating and alerts
' back on.
exiterr:
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Matching is by exact text: each checked-list entry equal to the chosen combo text is checked
    ''' and selected. Other entries keep their state, so earlier picks stay checked. The prompt
    ''' matches no entry, and a Nothing SelectedItem throws and is ignored.
    ''' </summary>
    Private Sub Cbo_LedgerName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LedgerName.SelectedIndexChanged
        Try
            Dim s As String = Cbo_LedgerName.SelectedItem.ToString
            For i = 0 To Chk_SelectLedger.Items.Count - 1
                If s = Chk_SelectLedger.Items.Item(i).ToString Then
                    Chk_SelectLedger.SetItemCheckState(i, CheckState.Checked)
                    Chk_SelectLedger.SetSelected(i, True)
                Else

                End If
            Next
        Catch ex As Exception
        End Try
    End Sub


End Class
