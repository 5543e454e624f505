' Fills the voucher form's pick lists from the accounting data source and keeps its select-all
' check boxes in step with those lists. LoadGroup reads group names over ODBC through ADODB, lets
' an Excel QueryTable write them onto a temporary worksheet, copies the name column back through
' the clipboard and then deletes that sheet. LoadValidLedger and LoadValidLedger1 put an XML
' export request in the shared RequestXML field, take the reply from Response_TallyRequest, and
' pull each account's display name out of it. The shared lst and MySource fields carry the names
' from parsing into the item lists and autocomplete sources. Each loader turns off Excel screen
' updating and alerts and starts the progress bar first, and restores them on its return paths.
Imports System.IO
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_LedgerVoucherNew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the group list from scratch. The ledger combo and the group check list are emptied
    ''' too, and the first combo entry is a prompt, so SelectedIndex 0 at the end shows the prompt
    ''' rather than a group.
    ''' </summary>
    Private Sub LoadGroup()

        ' Screen updating and alerts are switched off while the temporary sheet is built and
        ' removed. They are switched back on at every exit of the method.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        STartProgressBar()

        'LoadGroup--------------------------------
        Cbo_LedgerName.Items.Clear()
        Chk_Grpledger.Items.Clear()
        Cbo_LoadGroup.Items.Clear()
        lst.Clear()
        Cbo_LoadGroup.Items.Add("--Please Select Parent Name--")

        Try
            '------------------------------
            Dim qltStr As String = Nothing
            Dim dsnStr As String = Nothing
            Dim tableStr As String = Nothing

            qltStr = "$Name as [Name]"
            tableStr = "Groups"
            '-----------------------------------------------

            Dim MyConnection As Object = Nothing
            Dim MyRecordSet As Object = Nothing
            Dim MyQueryTable As Excel.QueryTable

            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and each case opens the
            ' DSN set up for that bitness. An ODBC driver can only be loaded by a process of the
            ' same bitness.
            If IntPtr.Size = 4 Then
                'Create the ADODB.Connection object
                Try
                    MyConnection = CreateObject("ADODB.Connection")
                    'Connecting ODBC through DSN
                    MyConnection.Open("DSN=TallyODBC_9000;")
                Catch ex As Exception
                    ' Exit Sub skips the restore at the end of the method, so the progress bar and
                    ' the Excel flags are reset on this path itself.
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try

            ElseIf IntPtr.Size = 8 Then

                'Create the ADODB.Connection object
                Try
                    MyConnection = CreateObject("ADODB.Connection")
                    'Connecting ODBC through DSN
                    MyConnection.Open("DSN=TallyODBC64_9000;")
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try
            End If

            'Create the ADODB.Recordset object
            Dim queryType As Integer = 1
            Try

                ' The query text comes out as Select $Name as [Name] From  Groups. A failure to
                ' open it is reported with the same message as a failed connection.
                MyRecordSet = CreateObject("ADODB.Recordset")
                MyRecordSet.CursorLocation = 3
                'Get the records in the recordset based on the query
                MyRecordSet.Open("Select " & qltStr & " From " & " " & tableStr, MyConnection, 1, 3)

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Give Error....
                MyConnection.Close()
                ' The connection was opened above, so it is closed before leaving on a query
                ' failure.
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            'Add a sheet.
            Dim tmpSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            ' Sheets.Add makes the new sheet active, so ActiveSheet here is the temporary sheet.
            ' If the rename fails, for example because a sheet with that name already exists, the
            ' error is ignored and the sheet keeps its default name.
            Try
                'Rename the sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Name = tableStr
            Catch ex As Exception

            End Try
            'Create a QueryTable For All Groups.
            MyQueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=MyRecordSet, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New DataSet
            ' Refresh writes the recordset onto the new sheet starting at A1. It has to run before
            ' the connection is closed, which happens even when it fails.
            Try
                MyQueryTable.Refresh()
            Finally
                MyConnection.Close()
            End Try

            'Tidy up
            MyConnection = Nothing

            'Main Values Paste
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False


                ' Row 1 holds the headers written by the refresh. Selecting from A1 to the last
                ' filled cell on its right covers those headers, so the Replace strips any dollar
                ' sign from them, and A1 is then set to Name regardless.
                Globals.ThisAddIn.Application.Cells(1, 1).select()

                With Globals.ThisAddIn.Application.ActiveSheet
                    .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                End With
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                qltStr = "$Name as [Name]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                ' The names start in A2, and End(xlDown) stops at the last cell before the first
                ' blank in column A, so the copied block is the unbroken run of group names.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                End With
                Globals.ThisAddIn.Application.Selection.Copy()
                Dim str As String

                ' Copied cells reach the clipboard as text with one row per line, so the column
                ' becomes a newline-separated string.
                str = Clipboard.GetText

                Try
                    ' Quotes are removed, and Trim drops a trailing line break, so the split
                    ' yields no empty last entry. For example, cells Capital Account and Sundry
                    ' Debtors copy as Capital Account, newline, Sundry Debtors, newline; after
                    ' Trim the split returns exactly two names.
                    str = str.Replace("""", "").Trim
                Catch ex As Exception

                End Try


                Dim lines As String() = str.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                For Each line As String In lines

                    ' Each name goes into the combo after the prompt entry, and also into lst,
                    ' which feeds the autocomplete source below.
                    Cbo_LoadGroup.Items.Add(line)
                    lst.Add(line)
                Next

                Try
                    ' AddRange appends lst to MySource, and the combo then offers suggestions from
                    ' that collection as the user types.
                    MySource.AddRange(lst.ToArray())

                    Cbo_LoadGroup.AutoCompleteCustomSource = MySource
                    Cbo_LoadGroup.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cbo_LoadGroup.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception

                End Try

                ' Selecting the temporary sheet makes it the only selected sheet, so deleting
                ' SelectedSheets removes just that sheet. Alerts are still off, so Excel does not
                ' ask for confirmation.
                tmpSheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()

                EndProgressBar()
                ' Index 0 is the prompt entry added at the start.
                Cbo_LoadGroup.SelectedIndex = 0

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                EndProgressBar()

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            '---------------------------------

            EndProgressBar()
        Catch ex As Exception
            ' Reached, among other cases, when the refresh throws after its Finally has closed the
            ' connection. Only the progress bar is ended here; the flags are restored just below.
            EndProgressBar()
        End Try

        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Fills Chk_SelectLedger, Cbo_LedgerName and the shared autocomplete source with the account
    ''' names returned by the export request. The request is stored in RequestXML before
    ''' Response_TallyRequest is called, and the reply string is parsed here.
    ''' </summary>
    Public Sub LoadValidLedger()
        'Loadledger-----------------------------
        STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        lst.Clear()
        Dim result As String = Nothing
        RequestXML = Nothing
        Try

            ' The request exports the Trial Balance report as XML, exploded ledger-wise with
            ' transactions shown. It also adds a filter ABC, defined in the SYSTEM element, that
            ' keeps only accounts whose TBalCredits or TBalDebits is above zero.
            RequestXML = _
         "<ENVELOPE>" & _
         "<HEADER>" & _
         "<VERSION>1</VERSION>" & _
         "<TALLYREQUEST>Export</TALLYREQUEST>" & _
         "<TYPE>Data</TYPE>" & _
         "<ID>Trial Balance</ID>" & _
         "</HEADER>" & _
         "<BODY>" & _
         "<DESC>" & _
         "<STATICVARIABLES>" & _
         "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
         "<DSPShowOpening>No</DSPShowOpening>" & _
         "<DSPShowClosing>No</DSPShowClosing>" & _
         "<DSPShowTrans>Yes</DSPShowTrans>" & _
         "<DSPShowNett>No</DSPShowNett>" & _
         "<DSPShowPerc>No</DSPShowPerc>" & _
         "<DSPShowAllAccounts>No</DSPShowAllAccounts>" & _
         "</STATICVARIABLES>" & _
         "<TDL>" & _
         "<TDLMESSAGE>" & _
         "<REPORT NAME=""Trial Balance"" ISMODIFY=""Yes"">" & _
         "<ADD>SET: ExplodeFlag :""Yes""</ADD>" & _
         "<ADD>SET: IsLedgerWise :""Yes""</ADD>" & _
         "<LOCAL>Collection:Default:Add:Fetch:TBalDebits,TBalCredits</LOCAL>" & _
         "<LOCAL>Collection:Default:Add:Filter:ABC</LOCAL>" & _
         "</REPORT>" & _
         "<SYSTEM TYPE=""Formulae"" NAME=""ABC"" ISMODIFY=""No"" ISFIXED=""No"" ISINTERNAL=""No"">$TBalCredits>0 OR $TBalDebits >0</SYSTEM>" & _
         "</TDLMESSAGE>" & _
         "</TDL>" & _
         "</DESC>" & _
         "</BODY>" & _
         "</ENVELOPE>"

            result = Nothing
            result = Response_TallyRequest()

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' Reached when building or sending the request throws. The message includes the
            ' exception text, and nothing is added to the lists.
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        Try
            HttpReplace()
        Catch ex As Exception

        End Try


        ' In Visual Basic, a string compared with Nothing is also equal when it is empty. An empty
        ' reply therefore takes this branch, and only the progress bar is ended.
        If result = Nothing Then
            EndProgressBar()
        Else
            Try
                ' The reply may carry line breaks as carriage-return and line-feed character
                ' references. Removing them joins the text, so A&#13;&#10;B becomes AB; the pair
                ' goes first, then any lone line feed or carriage return.
                result = result.Replace("&#13;&#10;", "")
            Catch ex As Exception

            End Try
            Try
                result = result.Replace("&#10;", "")
            Catch ex As Exception

            End Try
            Try
                result = result.Replace("&#13;", "")
            Catch ex As Exception

            End Try
            Try
                Dim xmlDoc As New XmlDocument()
                Try
                    ' If the reply is not well-formed XML, the load is retried from the file under
                    ' pfFolderPath, which this code expects GetNewXMLFile to write from the same
                    ' reply. A failure there falls to the handler that shows the exception
                    ' message.
                    xmlDoc.Load(New StringReader(result))
                Catch ex As Exception
                    GetNewXMLFile(result)
                    xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try


                ' /ENVELOPE selects the root element, and each DSPACCNAME child holds one account
                ' whose DSPDISPNAME child gives the shown name. A DSPACCNAME without that child
                ' makes InnerText throw, which ends parsing with the warning message.
                Dim PRODUCTNodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each PRODUCTNode As XmlNode In PRODUCTNodes
                    Dim PRICELEVELNodes As XmlNodeList = PRODUCTNode.SelectNodes("DSPACCNAME")
                    For Each PRICELEVELNode As XmlNode In PRICELEVELNodes

                        ' LedgerName is a form field, so after the loop it holds the last name
                        ' read.
                        LedgerName = PRICELEVELNode.SelectSingleNode("DSPDISPNAME").InnerText
                        Chk_SelectLedger.Items.Add(LedgerName)

                        lst.Add(LedgerName)
                    Next
                Next

                Try

                    ' Cbo_LedgerName gets the names in reply order, the same order
                    ' Chk_SelectLedger received them in the loop above.
                    For row As Integer = 0 To lst.Count - 1
                        Cbo_LedgerName.Items.Add(lst.Item(row))
                    Next

                    MySource.AddRange(lst.ToArray())

                    Cbo_LedgerName.AutoCompleteCustomSource = MySource
                    Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception

                End Try
                ' If Cbo_LedgerName has no items, setting index 0 throws and control goes to the
                ' handler below, which shows the exception message.
                Cbo_LedgerName.SelectedIndex = 0

                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try
        End If

        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
    ''' <summary>
    ''' Runs the same request and parsing as LoadValidLedger, but fills only Chk_SelectLedger1,
    ''' which is cleared first. The combo and autocomplete source are left as they are, while lst
    ''' still ends up holding the parsed names.
    ''' </summary>
    Public Sub LoadValidLedger1()
        'Loadledger-----------------------------
        STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Chk_SelectLedger1.Items.Clear()
        lst.Clear()
        Dim result As String = Nothing
        RequestXML = Nothing

        Try

            RequestXML = _
         "<ENVELOPE>" & _
         "<HEADER>" & _
         "<VERSION>1</VERSION>" & _
         "<TALLYREQUEST>Export</TALLYREQUEST>" & _
         "<TYPE>Data</TYPE>" & _
         "<ID>Trial Balance</ID>" & _
         "</HEADER>" & _
         "<BODY>" & _
         "<DESC>" & _
         "<STATICVARIABLES>" & _
         "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
         "<DSPShowOpening>No</DSPShowOpening>" & _
         "<DSPShowClosing>No</DSPShowClosing>" & _
         "<DSPShowTrans>Yes</DSPShowTrans>" & _
         "<DSPShowNett>No</DSPShowNett>" & _
         "<DSPShowPerc>No</DSPShowPerc>" & _
         "<DSPShowAllAccounts>No</DSPShowAllAccounts>" & _
         "</STATICVARIABLES>" & _
         "<TDL>" & _
         "<TDLMESSAGE>" & _
         "<REPORT NAME=""Trial Balance"" ISMODIFY=""Yes"">" & _
         "<ADD>SET: ExplodeFlag :""Yes""</ADD>" & _
         "<ADD>SET: IsLedgerWise :""Yes""</ADD>" & _
         "<LOCAL>Collection:Default:Add:Fetch:TBalDebits,TBalCredits</LOCAL>" & _
         "<LOCAL>Collection:Default:Add:Filter:ABC</LOCAL>" & _
         "</REPORT>" & _
         "<SYSTEM TYPE=""Formulae"" NAME=""ABC"" ISMODIFY=""No"" ISFIXED=""No"" ISINTERNAL=""No"">$TBalCredits>0 OR $TBalDebits >0</SYSTEM>" & _
         "</TDLMESSAGE>" & _
         "</TDL>" & _
         "</DESC>" & _
         "</BODY>" & _
         "</ENVELOPE>"

            result = Nothing
            result = Response_TallyRequest()

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        Try
            HttpReplace()
        Catch ex As Exception

        End Try


        ' An empty reply also counts as Nothing here, so it leaves the check list empty after the
        ' clear above.
        If result = Nothing Then
            EndProgressBar()
        Else
            Try
                result = result.Replace("&#13;&#10;", "")
            Catch ex As Exception

            End Try
            Try
                result = result.Replace("&#10;", "")
            Catch ex As Exception

            End Try
            Try
                result = result.Replace("&#13;", "")
            Catch ex As Exception

            End Try
            Try
                Dim xmlDoc As New XmlDocument()
                Try
                    xmlDoc.Load(New StringReader(result))
                Catch ex As Exception
                    GetNewXMLFile(result)
                    xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                ' Each DSPACCNAME element under the root yields one entry, in the order the reply
                ' lists them.
                Dim PRODUCTNodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each PRODUCTNode As XmlNode In PRODUCTNodes
                    Dim PRICELEVELNodes As XmlNodeList = PRODUCTNode.SelectNodes("DSPACCNAME")
                    For Each PRICELEVELNode As XmlNode In PRICELEVELNodes

                        LedgerName = PRICELEVELNode.SelectSingleNode("DSPDISPNAME").InnerText
                        Chk_SelectLedger1.Items.Add(LedgerName)

                        lst.Add(LedgerName)
                    Next
                Next

                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try
        End If

        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
    ''' <summary>
    ''' Calls SelectAll or UnSelectAll on Chk_Grpledger, then sets Chk_Ledgerwise from the checked
    ''' count: more than one ticks it, and exactly one unticks it. For example, if three groups end
    ''' up checked, Chk_Ledgerwise is ticked.
    ''' </summary>
    Private Sub Chk_GrpSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_GrpSelectAll.CheckedChanged

        If Chk_GrpSelectAll.Checked = True Then

            SelectAll(Chk_Grpledger)

            ' With nothing checked, neither branch runs here, so Chk_Ledgerwise keeps its state.
            If Chk_Grpledger.CheckedItems.Count > 1 Then
                Chk_Ledgerwise.Checked = True
            ElseIf Chk_Grpledger.CheckedItems.Count = 1 Then
                Chk_Ledgerwise.Checked = False
            End If
        Else

            UnSelectAll(Chk_Grpledger)

            ' A count of zero unticks Chk_Ledgerwise. Other counts follow the same rule as in the
            ' ticked branch.
            If Chk_Grpledger.CheckedItems.Count > 1 Then
                Chk_Ledgerwise.Checked = True
            ElseIf Chk_Grpledger.CheckedItems.Count = 1 Then
                Chk_Ledgerwise.Checked = False
            ElseIf Chk_Grpledger.CheckedItems.Count = 0 Then
                Chk_Ledgerwise.Checked = False
            End If
        End If


    End Sub


    ''' <summary>
    ''' Same rule as the group handler, applied to Chk_SelectLedger. Chk_Ledgerwise is ticked for
    ''' more than one checked entry, and unticked for one, or for none when unticking.
    ''' </summary>
    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged

        If Chk_SelectAll.Checked = True Then

            SelectAll(Chk_SelectLedger)

            If Chk_SelectLedger.CheckedItems.Count > 1 Then
                Chk_Ledgerwise.Checked = True
            ElseIf Chk_SelectLedger.CheckedItems.Count = 1 Then
                Chk_Ledgerwise.Checked = False

            End If
        Else

            UnSelectAll(Chk_SelectLedger)


            If Chk_SelectLedger.CheckedItems.Count > 1 Then
                Chk_Ledgerwise.Checked = True
            ElseIf Chk_SelectLedger.CheckedItems.Count = 1 Then
                Chk_Ledgerwise.Checked = False
            ElseIf Chk_SelectLedger.CheckedItems.Count = 0 Then
                Chk_Ledgerwise.Checked = False
            End If
        End If

    End Sub
    ''' <summary>
    ''' Passes Chk_Ext_VchType to SelectAll or UnSelectAll according to this box's state. Unlike the
    ''' two handlers above, it leaves Chk_Ledgerwise alone.
    ''' </summary>
    Private Sub Chk_Vch_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Vch_SelectAll.CheckedChanged

        If Chk_Vch_SelectAll.Checked = True Then

            SelectAll(Chk_Ext_VchType)

        Else

            UnSelectAll(Chk_Ext_VchType)

        End If

    End Sub

End Class
