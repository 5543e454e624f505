' Fills the ledger checklist Chk_SelectLedger, the combo Cbo_LedgerName and its autocomplete list
' with ledger names, read from the accounts source in one of two ways. LoadLedger sends an XML
' export request held in RequestXML, strips line-break character references from the reply, and
' reads the names with an XPath query. ListOfLedger instead opens an ADO connection through an
' ODBC DSN, lets an Excel query table write the result onto a temporary sheet, reads the name
' column back through the clipboard, and then deletes that sheet. Both methods append to the
' shared lst and MySource collections and switch Excel screen updating and alerts off while they
' work.
Imports Newtonsoft.Json
Imports Microsoft.Win32
Imports System.IO
Imports System.Net.Http
Imports System.Xml
Imports System.Xml.XPath

Partial Public Class Frm_IncomeExpenditure
    Inherits System.Windows.Forms.Form

#Region "Load LEDGER"
#Region "Load LEDGER FROM TALLY USING HTTP REQUEST"
    ''' <summary>
    ''' RequestXML is assigned before Response_TallyRequest is called, so the request text must be
    ''' in place before that call; any exception from the call is reported as a connection error and
    ''' the method returns.
    ''' </summary>
    Sub LoadLedger()
        STartProgressBar()
        ' Excel redraw and alert dialogs stay off for the whole load; each exit branch below sets
        ' both back to True.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim _xmlResponse As String = Nothing
        RequestXML = Nothing
        Try
            ' The export asks for the "List of Accounts" report in XML form; unlike ListOfLedger,
            ' no balance condition is applied here, so every ledger the reply lists is added.
            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>List of Accounts</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""List of Accounts"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            _xmlResponse = Nothing
            _xmlResponse = Response_TallyRequest()
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End Try
        Try
            HttpReplace()
        Catch ex As Exception
        End Try
        ' Comparing a String with Nothing is also true for an empty string, so an empty reply
        ' makes the method return quietly with no message.
        If _xmlResponse = Nothing Then
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        Else
            Try
                ' Carriage-return and line-feed character references are removed before parsing,
                ' so a name sent as "Cash&#13;&#10;Box" becomes "CashBox".
                _xmlResponse = _xmlResponse.Replace("&#13;&#10;", "")
            Catch ex As Exception
            End Try
            Try
                _xmlResponse = _xmlResponse.Replace("&#10;", "")
            Catch ex As Exception
            End Try
            Try
                _xmlResponse = _xmlResponse.Replace("&#13;", "")
            Catch ex As Exception
            End Try
            Try
                Dim xmlDoc As XmlDocument = New XmlDocument() ' XmlDocument to load the Xml Response
                Try
                    ' If the string does not parse, the response is passed to GetNewXMLFile and
                    ' the document is then loaded from test_Db.XML under pfFolderPath; a failure
                    ' there falls to the outer handler, which shows a warning.
                    xmlDoc.Load(New System.IO.StringReader(_xmlResponse)) 'Loading the Xml to xmlDoc variable 
                Catch ex As Exception
                    GetNewXMLFile(_xmlResponse)
                    xmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                ' Xml Tag to obtain the Xml node's
                Dim xNodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/LEDGER/LANGUAGENAME.LIST/NAME.LIST")
                ' Each NAME.LIST under a ledger's LANGUAGENAME.LIST contributes its first NAME
                ' child; a NAME.LIST without one makes SelectSingleNode return Nothing, and the
                ' loop ends in the outer handler.
                For Each xn As XmlNode In xNodes
                    LedgerName = xn.SelectSingleNode("NAME").InnerText
                    Chk_SelectLedger.Items.Add(LedgerName)
                    ' lst is shared and is not cleared in this method, so the combo and MySource
                    ' receive every name it holds, including names from earlier calls.
                    lst.Add(LedgerName)
                Next
                Try
                    For i As Integer = 0 To lst.Count - 1
                        Cbo_LedgerName.Items.Add(lst(i))
                    Next
                    ' With SuggestAppend and a custom source, text typed into the combo is
                    ' completed from the names in MySource.
                    MySource.AddRange(lst.ToArray())
                    Cbo_LedgerName.AutoCompleteCustomSource = MySource
                    Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception

                End Try
                ' When no names were loaded, setting index 0 throws, and the outer handler reports
                ' that as a warning.
                Cbo_LedgerName.SelectedIndex = 0
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End If
    End Sub
#End Region

#Region "Load LEDGER FROM TALLY USING ODBC"
    ''' <summary>
    ''' Only ledgers with a positive current-year balance or a positive opening balance are read;
    ''' the checklist and the select-all box are reset first so the new names replace the old ones
    ''' in the checklist.
    ''' </summary>
    Sub ListOfLedger()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        STartProgressBar()

        Chk_SelectLedger.Items.Clear()
        Chk_GrpSelectAll.CheckState = CheckState.Unchecked
        Try
            Dim strFields As String = Nothing
            Dim strWhere As String = Nothing
            Dim strTableName As String = Nothing

            '-----Fields required for your query------------------
            strFields = "$Name as [Name]"

            '-----Condition as per your note--------------------------
            strWhere = "$_ThisYearBalance > 0 Or $OpeningBalance > 0"
            '-----Tally default table name for the required data-----------------------
            strTableName = "ListofAllLedgers"
            Dim QT As Microsoft.Office.Interop.Excel.QueryTable
            '-----Setting Connection string per system config---------------------------
            Dim ED_CON = Nothing
            Dim ED_RECSET = Nothing
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
                ' matches the bitness of the Excel process hosting the add-in.
                If IntPtr.Size = 4 Then
                    ED_CON = CreateObject("ADODB.Connection")
                    ED_CON.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    ED_CON = CreateObject("ADODB.Connection")
                    ED_CON.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Dim i As Integer = 1
            Try
                ED_RECSET = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient; opening with 1 and 3 asks for a keyset cursor with optimistic
                ' locking. The query sent is "Select $Name as [Name] from ListofAllLedgers where
                ' $_ThisYearBalance > 0 Or $OpeningBalance > 0".
                ED_RECSET.CursorLocation = 3
                ED_RECSET.Open("Select " & strFields & " " & _
                           "from  " & strTableName & " " & _
                           "where " & strWhere _
                            & "", ED_CON, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ED_CON.Close()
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
            'Adding and defining query table
            Dim TempSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' The deletion step uses the reference kept from Sheets.Add to find this sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledger"
            Catch ex As Exception
            End Try

            ' The query table goes to A1 of the active sheet, which is the sheet just added, so
            ' the refresh writes a header row followed by one ledger name per row.
            QT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=ED_RECSET, _
                      Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet

            ' Finally closes the connection even when Refresh throws; that exception still reaches
            ' the outer handler.
            Try
                QT.Refresh()
            Finally
                'Closing Connection
                ED_CON.Close()
            End Try
            ED_CON = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                'Selecting Imported Data
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' The header cells from A1 rightward lose every "$", and A1 is then overwritten
                ' with "Name", so the header row holds no field syntax.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, _
                    SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                    ReplaceFormat:=False)
                strFields = "$Name as [Name]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' The range from A2 down to the last filled cell is copied, and the clipboard text
                ' holds one cell per line.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Dim t As String = Clipboard.GetText()
                Try
                    ' Quotes are removed, and Trim drops the trailing line break, so
                    ' "Cash\r\nBank\r\n" becomes "Cash\r\nBank" and splits into two names rather
                    ' than two names plus an empty one.
                    t = t.Replace("""", "").Trim()
                Catch ex As Exception
                End Try
                Dim alllines As String() = t.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                ' Empty clipboard text equals Nothing here, so no names are added and
                ' SelectedIndex is left unchanged.
                If t <> Nothing Then
                    For Each line As String In alllines
                        Chk_SelectLedger.Items.Add(line)
                        lst.Add(line)
                    Next

                    Try
                        For i = 0 To lst.Count - 1
                            Cbo_LedgerName.Items.Add(lst(i))
                        Next
                        MySource.AddRange(lst.ToArray())
                        Cbo_LedgerName.AutoCompleteCustomSource = MySource
                        Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
                    Catch ex As Exception

                    End Try
                    Cbo_LedgerName.SelectedIndex = 0
                End If
                'Deleting Sheet
                TempSheet.Select()
                ' TempSheet is selected just before this, so the delete removes only the temporary
                ' sheet; DisplayAlerts set to False above suppresses Excel's delete confirmation.
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        End Try
        ' This is reached after every handled failure below the connection step, so Excel redraw
        ' and alerts are always turned back on at the end.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
#End Region

#End Region

End Class
