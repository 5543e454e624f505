' Fills the ledger pickers on this form in one of two ways. LoadLedger sends an XML export request
' and reads ledger names out of the returned envelope. ListOfLedger queries an ODBC data source
' through ADODB, lands the rows on a temporary worksheet with an Excel QueryTable, and reads the
' names back through the clipboard. Both add each name to Chk_SelectLedger and the shared list
' lst, fill Cbo_LedgerName and its MySource autocomplete from lst, and select the first combo
' item. Both turn off Excel screen updating and alerts and start the progress bar first, and
' restore them before returning.
Imports System.Xml
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel
Imports T_CAAT.GlobalVariable1
Partial Public Class Frm_IncomeExpenditure_Monthly
    Inherits System.Windows.Forms.Form

#Region "Loading Ledger"
    ''' <summary>
    ''' RequestXML is a field assigned here rather than passed in, and Response_TallyRequest is
    ''' called right after it is set. Connection failures end the method with a message.
    ''' </summary>
    Public Sub LoadLedger()
        Call STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim RespLedger As String = Nothing
        RequestXML = Nothing
        Try

            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE>" _
                                & "<ID>List of Accounts</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE>" _
                                & "<REPORT NAME=""List of Accounts"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

            RespLedger = Nothing
            RespLedger = Response_TallyRequest()

            ' Errors from HttpReplace are ignored here and again after the outer Try, so it runs
            ' twice on the success path.
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            Call EndProgressBar()
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End Try

        Try
            HttpReplace()
        Catch ex As Exception

        End Try

        ' In VB, comparing a String to Nothing is also true for an empty string, so an empty
        ' response silently restores Excel and stops the bar.
        If RespLedger = Nothing Then
            Call EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Else
            ' Encoded CR/LF entity references are stripped so that ledger names read from the XML
            ' carry no line breaks.
            Try
                RespLedger = RespLedger.Replace("&#13;&#10;", "")
            Catch ex As Exception
            End Try

            Try
                RespLedger = RespLedger.Replace("&#10;", "")
            Catch ex As Exception

            End Try
            Try
                RespLedger = RespLedger.Replace("&#13;", "")
            Catch ex As Exception
            End Try

            Try
                Dim doc As New XmlDocument
                ' If the text does not parse directly, it is handed to GetNewXMLFile and the
                ' document is reloaded from test_Db.XML under pfFolderPath. A failure there falls
                ' to the outer Catch and is shown as a message.
                Try
                    doc.Load(New StringReader(RespLedger))
                Catch ex As Exception
                    GetNewXMLFile(RespLedger)
                    doc.Load((pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML"))
                End Try

                ' Takes the first NAME under each ledger's NAME.LIST. A NAME.LIST without a NAME
                ' makes SelectSingleNode return Nothing, and the InnerText call then throws into
                ' the outer Catch.
                Dim nodelist As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/LEDGER/LANGUAGENAME.LIST/NAME.LIST")
                For Each node As XmlNode In nodelist
                    LedgerName = node.SelectSingleNode("NAME").InnerText
                    Chk_SelectLedger.Items.Add(LedgerName)
                    lst.Add(LedgerName)
                Next
                Try
                    ' lst is shared and is not cleared in this method, so the combo is filled from
                    ' everything in lst, not only from this response.
                    For i As Integer = 0 To lst.Count - 1
                        Cbo_LedgerName.Items.Add(lst(i))
                    Next

                    MySource.AddRange(lst.ToArray())
                    Cbo_LedgerName.AutoCompleteCustomSource = MySource
                    Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource

                Catch ex As Exception
                End Try
                ' On an empty combo this throws ArgumentOutOfRangeException, which the outer Catch
                ' reports as a message.
                Cbo_LedgerName.SelectedIndex = 0
                Call EndProgressBar()
            Catch ex As Exception
                Call EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End If
    End Sub
#End Region
#Region "Ledger List of ODBC"
    ''' <summary>
    ''' Clears only the checked list and the select-all box; lst, MySource and Cbo_LedgerName keep
    ''' their earlier contents.
    ''' </summary>
    Public Sub ListOfLedger()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Call STartProgressBar()
        Chk_SelectLedger.Items.Clear()
        Chk_GrpSelectAll.CheckState = CheckState.Unchecked
        Try
            Dim Query As String = Nothing
            Dim criteria As String = Nothing
            Dim MainTableName As String = Nothing
            Query = "$Name as [Name]"
            ' Ledgers whose current-year and opening balances are both zero or negative are left
            ' out.
            criteria = "$_ThisYearBalance > 0 Or $OpeningBalance > 0"
            MainTableName = "ListofAllLedgers"
            Dim qt As Excel.QueryTable
            Dim GConn As Object = Nothing
            Dim Gcmd As Object = Nothing
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matches
                ' the bitness of the host process.
                If IntPtr.Size = 4 Then
                    GConn = CreateObject("ADODB.Connection")
                    GConn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    GConn = CreateObject("ADODB.Connection")
                    GConn.Open("DSN=TallyODBC64_9000;")
                End If

            Catch ex As Exception
                Call EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
            Dim i As Integer = 1
            Try
                Gcmd = CreateObject("ADODB.Recordset")
                ' Uses a client-side cursor, so the recordset is fetched in full before the
                ' QueryTable reads it.
                Gcmd.CursorLocation = 3
                Gcmd.Open("Select " & Query & " from  " & MainTableName & " where " & criteria & "", GConn, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                GConn.Close()
                GConn = Nothing
                Call EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' The added sheet becomes the active sheet, and the QueryTable is placed at its A1. If
            ' renaming it fails, for example because a sheet named Ledger already exists, the
            ' error is ignored.
            Dim TempSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledger"
            Catch ex As Exception
            End Try
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Gcmd, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet

            ' The Finally closes the recordset and the connection whether or not the refresh
            ' succeeds. On failure the temp sheet is deleted and the error rethrown to the outer
            ' Catch, which only stops the progress bar and shows no message.
            Try
                qt.Refresh()
            Catch
                TempSheet.Delete()
                Throw
            Finally
                Gcmd.Close()
                GConn.Close()
                GConn = Nothing
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                ' Strips "$" from the header cells across row 1, then overwrites A1 with "Name".
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Query = "$Name as [Name]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' Selects from A2 down to the last contiguous filled cell and copies it, so the
                ' ledger names are read as clipboard text.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Dim txt2 As String = Clipboard.GetText()
                Try
                    txt2 = txt2.Replace("""", "").Trim()
                Catch ex As Exception
                End Try
                ' Trim drops the trailing newline first. For example, "Cash" CRLF "Bank" CRLF
                ' becomes two entries rather than three with an empty last one.
                Dim str() As String = txt2.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                ' An empty clipboard text also compares equal to Nothing, so no names are added
                ' and the combo is left alone.
                If txt2 <> Nothing Then
                    For Each line As String In str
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

                ' The temp sheet is selected and the selection deleted; alerts are off, so Excel
                ' asks for no confirmation.
                TempSheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' On failure, the temp sheet is removed through DeleteTempSheet before the message
                ' is shown.
                EndProgressBar()
                DeleteTempSheet(TempSheet)
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        End Try
        ' Restores Excel on the path through the outer Catch as well, which sets neither flag
        ' itself.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub
#End Region

End Class
