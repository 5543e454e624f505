' Fills the ledger pickers (Cbo_LedgerName, Chk_SelectLedger) and the shared lst and MySource
' collections that back the combo's autocomplete, using one of two sources. LoadValidLedger runs
' an ADODB query over ODBC for ledgers whose parent contains "Bank" or "Cash". It writes the
' result to a temporary Excel sheet through a QueryTable, reads the names back through the
' clipboard, and then deletes the sheet. LoadLedger sends an XML export request through
' Response_TallyRequest and reads names from the XML reply. Both methods turn off Excel screen
' updating and alerts at the start and turn them back on when they leave.
Imports System.Deployment.Application
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Xml
Imports itextsharp.text
Imports itextsharp.text.pdf
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Newtonsoft.Json
Partial Public Class Frm_InFlowOutFlow_Statement
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Does any work only when Rb_All_Ledgers is checked; otherwise it just clears the lists and
    ''' leaves the combo holding the placeholder item.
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


        If Rb_All_Ledgers.Checked = True Then
            Dim TempSheet As Object = Nothing
            Try
                Dim Selclause1 As String = Nothing
                Dim SelClause2 As String = Nothing
                Dim CollectioName As String = Nothing

                Selclause1 = "$Name as [Name]"
                CollectioName = "ListofAllLedgers"

                Dim qt As QueryTable
                Dim conn, rs As Object
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                    ' chosen matches the process bitness, as ODBC drivers must. A failed Open
                    ' returns early with Excel settings restored.
                    If IntPtr.Size = 4 Then
                        conn = CreateObject("ADODB.Connection")
                        conn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        conn = CreateObject("ADODB.Connection")
                        conn.Open("DSN=TallyODBC64_9000;")
                    End If

                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

                Dim cmdLine As Integer = 1
                Try
                    rs = CreateObject("ADODB.Recordset")
                    ' 3 is adUseClient; in Open, 1 is adOpenKeyset and 3 is adLockOptimistic. The
                    ' filter matches by substring, so a parent such as "Bank Accounts" or "Petty
                    ' Cash" qualifies.
                    rs.CursorLocation = 3
                    rs.Open("Select " & Selclause1 & " From  " & CollectioName & " Where $Parent Contains 'Bank' Or $Parent Contains 'Cash'", conn, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    conn.Close()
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

                TempSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledgers"
                Catch ex As Exception

                End Try

                ' Binds the open recordset to A1 of the new sheet; Refresh then writes a header
                ' row followed by one row per ledger.
                qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                GlobalVariable1.cDs = New DataSet()
                ' The connection is closed only after Refresh, because the query table reads from
                ' the open recordset; it is closed also when Refresh fails.
                Try
                    qt.Refresh()
                Finally
                    conn.Close()
                End Try
                conn = Nothing

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    Globals.ThisAddIn.Application.Cells(1, 1).select()


                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    ' Strips "$" from every contiguous header cell to the right of A1; A1 is then
                    ' set to "Name" explicitly.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    Selclause1 = "$Name as [Name]"
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

                    ' Copies the names from A2 down to the last contiguous filled cell; the
                    ' clipboard text holds one name per line, separated by CRLF.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Dim RSet As String = Clipboard.GetText
                    Try
                        ' Quotes are removed, and Trim drops the trailing line break, so "Petty
                        ' Cash\r\nBank A\r\n" splits into exactly two rows with no empty last row.
                        RSet = RSet.Replace(Chr(34), "").Trim
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                    Try
                        ' In VB an empty string equals Nothing, so an empty clipboard adds no
                        ' names.
                        If RSet = Nothing Then

                        Else
                            Dim rows = RSet.Split({Environment.NewLine}, StringSplitOptions.None)

                            For Each row In rows

                                ' Checking the combo's items keeps a repeated name from being
                                ' added twice to any of the three lists.
                                If Cbo_LedgerName.Items.Contains(row) Then

                                Else
                                    ' Blank rows from the split are skipped.
                                    If row = Nothing Then

                                    Else
                                        Chk_SelectLedger.Items.Add(row)
                                        Cbo_LedgerName.Items.Add(row)
                                        lst.Add(row)
                                    End If
                                End If

                            Next
                            Try
                                MySource.AddRange(lst.ToArray())
                                Cbo_LedgerName.AutoCompleteCustomSource = MySource
                                Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                                Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
                            Catch ex As Exception

                            End Try
                        End If


                        ' Index 0 is the placeholder added at the start.
                        Cbo_LedgerName.SelectedIndex = 0
                    Catch ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    ' The temporary sheet is deleted with alerts off, so Excel asks for no
                    ' confirmation.
                    TempSheet.Select()
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()


                    EndProgressBar()

                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try

                EndProgressBar()

            Catch ex As Exception
                EndProgressBar()
                ' Removes the temporary sheet if the failure happened after it was added.
                If TempSheet IsNot Nothing Then TempSheet.Delete()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End If

        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Public Sub LoadLedger()
        STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Dim lngTickCount As String = Nothing
        RequestXML = Nothing

        Try

            ' Asks for the "List of Accounts" report exported in XML format.
            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>List of Accounts</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "List of Accounts" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & "></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

            lngTickCount = Nothing
            ' RequestXML is set before this call. The returned text, held in lngTickCount, is the
            ' XML parsed below.
            lngTickCount = Response_TallyRequest()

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

        ' An empty or Nothing reply ends the load with no change to the lists.
        If lngTickCount = Nothing Then
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Else

            Try
                ' Line-break character references are removed so that each ledger name reads as
                ' one line, e.g. "A&#13;&#10;B" becomes "AB". Each Replace removes every
                ' occurrence.
                lngTickCount = lngTickCount.Replace("&#13;&#10;", "")
            Catch ex As Exception

            End Try
            Try
                lngTickCount = lngTickCount.Replace("&#10;", "")
            Catch ex As Exception

            End Try
            Try
                lngTickCount = lngTickCount.Replace("&#13;", "")
            Catch ex As Exception

            End Try

            Try


                Dim xmlDoc As New XmlDocument()

                Try

                    ' If the reply does not parse as XML, GetNewXMLFile is given the raw reply and
                    ' the document is loaded from test_Db.XML under pfFolderPath. If that load
                    ' also fails, the outer Catch shows the error.
                    xmlDoc.Load(New StringReader(lngTickCount))
                Catch ex As Exception
                    GetNewXMLFile(lngTickCount)
                    xmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT" & "\test_Db.XML")
                End Try
                ' Each matched NAME.LIST node yields one ledger name, taken from its first NAME
                ' child.
                Dim nodeList As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/LEDGER/LANGUAGENAME.LIST/NAME.LIST")

                ' The lists are cleared so a reload does not add to earlier names. Unlike the ODBC
                ' path, this path has no duplicate check.
                Chk_SelectLedger.Items.Clear()
                Cbo_LedgerName.Items.Clear()
                lst.Clear()
                MySource.Clear()
                For Each node As XmlNode In nodeList

                    ' A NAME.LIST with no NAME child makes SelectSingleNode return Nothing, so
                    ' InnerText throws and the outer Catch ends the load.
                    LedgerName = node.SelectSingleNode("NAME").InnerText
                    Chk_SelectLedger.Items.Add(LedgerName)
                    lst.Add(LedgerName)
                Next
                Try
                    ' No placeholder is added on this path, so index 0 below selects the first
                    ' ledger. With no ledgers at all, that assignment throws, and the message box
                    ' reports it.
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
                EndProgressBar()

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub

            End Try

            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End If
    End Sub


End Class
