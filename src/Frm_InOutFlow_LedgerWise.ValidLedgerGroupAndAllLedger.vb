' Fills this form's lists from Tally. LoadValidLedgerGroup sends an ODBC query through ADO for
' ledgers whose parent is in DB_PriGrp_List. It loads the results into a temporary Excel sheet
' through a QueryTable, reads the names back through the clipboard, and adds each distinct
' non-empty name to Chk_Grpledger, lst and MySource. Ext_AllLedger sends an XML export request
' through Response_TallyRequest and parses the AUDITSTATNAME nodes; when Rb_Ext_Select is checked
' it loads them into Chk_Ext_VchType. Both methods switch off Excel screen updating and alerts
' during the work, turn them back on in Finally, and wrap the work in
' STartProgressBar/EndProgressBar.
Imports Microsoft.Win32.TaskScheduler
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Partial Public Class Frm_InOutFlow_LedgerWise
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When checked, Ext_AllLedger adds the parsed voucher types to Chk_Ext_VchType and stops with
    ''' a message if none arrive.
    ''' </summary>
    Friend WithEvents Rb_Ext_Select As RadioButton

    ''' <summary>
    ''' Rebuilds the ledger name lists for the primary groups currently held in DB_PriGrp_List.
    ''' </summary>
    Private Sub LoadValidLedgerGroup()
        STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' The lists are emptied first so that repeated calls do not add to earlier results; only
        ' Chk_Grpledger, lst and MySource are filled again below.
        Cbo_LedgerName.Items.Clear()
        Chk_Grpledger.Items.Clear()
        Cbo_LoadGroup.Items.Clear()
        lst.Clear()
        MySource.Clear()
        ' Concatenating onto Nothing acts like an empty string, but if DB_PriGrp_List is empty
        ' this stays Nothing and the TrimEnd below throws, which the outer Catch handles by ending
        ' the progress bar with no message.
        Dim Str_PriGrp As String = Nothing

        '----Prepare Primary Group List for Where clause
        For I = 0 To DB_PriGrp_List.Count - 1
            Dim Val1 As String = Nothing
            Val1 = DB_PriGrp_List.Item(I).ToString()
            ' Doubling single quotes keeps names valid inside the SQL literal, so the groups
            ' Sundry Debtors and Bank's give "$Parent = 'Sundry Debtors' Or $Parent = 'Bank''s' Or
            ' ".
            Str_PriGrp = Str_PriGrp & "$Parent = '" & Val1.Replace("'", "''") & "' Or "
        Next

        Dim _MyConnector As Object = Nothing
        Try
            Dim Str_List As String = Nothing
            Dim Str_Tdp_Name As String = Nothing
            Str_List = "$Name as [Name]"
            Str_Tdp_Name = "ListofAllLedgers"

            ' These four trims remove the trailing " Or ", and they stop at the closing quote of
            ' the last clause, so the example becomes "$Parent = 'Sundry Debtors' Or $Parent =
            ' 'Bank''s'".
            Str_PriGrp = Str_PriGrp.TrimEnd(" ")
            Str_PriGrp = Str_PriGrp.TrimEnd("r")
            Str_PriGrp = Str_PriGrp.TrimEnd("O")
            Str_PriGrp = Str_PriGrp.TrimEnd(" ")

            Dim _MyRecordSet As Object = Nothing

            Try
                ' The DSN has to match the bitness of the process (a pointer size of 4 or 8
                ' bytes); any other size leaves the connector as Nothing.
                If IntPtr.Size = 4 Then ''32bit
                    _MyConnector = CreateObject("ADODB.Connection")
                    _MyConnector.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then ''64bit
                    _MyConnector = CreateObject("ADODB.Connection")
                    _MyConnector.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                _MyRecordSet = CreateObject("ADODB.Recordset")
                ' Uses the ADO constants adUseClient here, and adOpenKeyset with adLockOptimistic
                ' in the Open call below.
                _MyRecordSet.CursorLocation = 3
                _MyRecordSet.Open("Select " & Str_List & " From  " & Str_Tdp_Name & " Where " & Str_PriGrp & "", _MyConnector, 1, 3)

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                _MyConnector.Close()
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            ' The new sheet becomes the active sheet and holds the query output only until it is
            ' deleted further down; if renaming it to Groups fails, for example because that name
            ' already exists, the error is ignored.
            Dim TmpSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups"
            Catch ex As Exception

            End Try

            Dim QT As Excel.QueryTable
            ' The QueryTable writes the recordset's field header in A1 and the rows below it, but
            ' only when Refresh runs, so the connection is closed after the refresh and not
            ' before.
            QT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=_MyRecordSet, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet()
            QT.Refresh()

            _MyConnector.Close()
            _MyConnector = Nothing

            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                ' Removes the "$" prefixes from the header row, although A1 is overwritten with
                ' Name straight after.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                               SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Str_List = "$Name as [Name]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' Selects from A2 down to the last contiguous filled cell; after the copy, the
                ' clipboard text holds one name per line, separated by CRLF.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Dim clipText As String = Clipboard.GetText

                Try
                    ' Trim removes the trailing line break that the copy adds, but it also removes
                    ' leading spaces from the first name.
                    clipText = clipText.Replace("""", "").Trim()
                    HttpReplace()
                Catch ex As Exception

                End Try

                Try
                    ' In VB an empty string compares equal to Nothing, so an empty copy skips the
                    ' parsing.
                    If clipText = Nothing Then
                        Exit Try
                    End If

                    Dim lines As String() = clipText.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                    For Each line As String In lines

                        ' Names already in Chk_Grpledger are skipped, and blank lines are skipped
                        ' by the Nothing test, so lst holds each name once.
                        If Chk_Grpledger.Items.Contains(line) Then

                        Else
                            If line = Nothing Then

                            Else
                                Chk_Grpledger.Items.Add(line)
                                lst.Add(line)
                            End If

                        End If

                    Next


                    Try
                        MySource.AddRange(lst.ToArray())
                    Catch ex As Exception

                    End Try
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Selecting the temporary sheet and deleting the selected sheets removes it, and
                ' DisplayAlerts = False stops Excel from asking for confirmation.
                TmpSheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            EndProgressBar()
        Catch ex As Exception
            ' State 0 is adStateClosed, so only an open connection gets closed.
            If _MyConnector IsNot Nothing AndAlso _MyConnector.State <> 0 Then _MyConnector.Close()
            EndProgressBar()
        Finally
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        EndProgressBar()
    End Sub
    ''' <summary>
    ''' Asks Tally for its voucher type statistics and, in select mode, lists the voucher types for
    ''' the user to choose from.
    ''' </summary>
    Private Sub Ext_AllLedger()

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            Dim myxml As String = Nothing
            RequestXML = Nothing

            STartProgressBar()
            Try
                ' Requests the VchType Statistics report as an XML export.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>VchType Statistics</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""VchType Statistics"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                myxml = Nothing
                myxml = Response_TallyRequest()

                Try
                    ' Every "?" character in the response is removed, not only those in names.
                    myxml = myxml.Replace("?", "")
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

            ' A Nothing or empty response ends the method quietly, with Excel settings restored.
            If myxml = Nothing Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            Try
                Dim input As String = myxml
                ' Encoded line breaks and &quot; entities are dropped before parsing, so names
                ' lose embedded quotes.
                Dim regex As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                Dim result As String = regex.Replace(input, "")
                myxml = result
            Catch ex As Exception

            End Try


            Try
                '-----get responce as XML in the form of string.
                Dim xmlDoc1 As New Xml.XmlDocument
                Try
                    ' If the text does not parse, it is passed to GetNewXMLFile and the document
                    ' is then loaded from test_Db.XML under pfFolderPath.
                    xmlDoc1.Load(New IO.StringReader(myxml))
                Catch ex As Exception
                    Call GetNewXMLFile(myxml)
                    xmlDoc1.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try


                Dim nodelist1 As Xml.XmlNodeList
                ' The absolute path matches the root element itself, so this loop runs at most
                ' once, when the root is named ENVELOPE.
                nodelist1 = xmlDoc1.DocumentElement().SelectNodes("/ENVELOPE")

                Dim node_val As String = Nothing
                Dim A1 As New ArrayList

                Dim node_Led2 As String = Nothing
                Dim A2 As New ArrayList

                For Each node As Xml.XmlNode In nodelist1
                    Dim count As Integer = 0
                    Dim Temp_NodeList1 As Xml.XmlNodeList
                    ' Only direct AUDITSTATNAME children of the root are read.
                    Temp_NodeList1 = node.SelectNodes("AUDITSTATNAME")

                    For Each parties As Xml.XmlNode In Temp_NodeList1
                        Try
                            node_val = parties.InnerText
                            A1.Add(node_val)
                        Catch ex As Exception

                        End Try
                    Next

                    If Rb_Ext_Select.Checked = True Then
                        For I As Integer = 0 To Temp_NodeList1.Count - 1
                            Try
                                Chk_Ext_VchType.Items.Add(A1.Item(I))
                            Catch ex As Exception

                            End Try
                        Next
                    End If
                Next

                ' All mode needs no list, so only select mode is checked for an empty result.
                If Rb_Ext_All.Checked = True Then

                ElseIf Rb_Ext_Select.Checked = True Then
                    ' Exiting here still runs the Finally block, so Excel updating and alerts are
                    ' turned back on.
                    If Chk_Ext_VchType.Items.Count = 0 Then
                        EndProgressBar()
                        MessageBox.Show("There are no voucher types for the specified period.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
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
        Finally
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub
End Class
