' Fills form data from Tally in two ways. LoadLedgerName9 sends an XML export request for the
' account list through Response_TallyRequest and reads ledger names from the reply. If the reply
' text will not parse, it loads a file written by GetNewXMLFile instead. LoadGroupName1 queries
' the ledgers under the group chosen in Cbo_Group over ODBC and writes the rows to a temporary
' worksheet with a QueryTable. It then copies the name column through the clipboard into CboValue1
' and deletes the sheet.
Imports Microsoft.Office.Interop
Imports System
Imports System.Xml
Imports System.Deployment
Imports System.Windows.Forms.MessageBox
Imports System.Windows.Forms.MessageBoxButtons
Imports System.Windows.Forms.MessageBoxIcon

Partial Public Class Frm_DayBookFilter
    Inherits System.Windows.Forms.Form

    Private Sub LoadLedgerName9()
        Call StartProgressBar2()
        Dim Response_XML As String = Nothing

        ' RequestXML is a class-level field, not a local, and it is set here before
        ' Response_TallyRequest runs.
        RequestXML = Nothing
        Try
            RequestXML = "<ENVELOPE>" & _
                             "<HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>List of Accounts</ID></HEADER>" & _
                             "<BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES>" & _
                             "<TDL><TDLMESSAGE><REPORT NAME=""List of Accounts"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

            Response_XML = Nothing
            Response_XML = Response_TallyRequest()
        Catch ex As Exception
            Call EndProgressBar()
            MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", OK, Asterisk)
            Exit Sub
        End Try

        ' In VB, comparing a string to Nothing with = is also true for an empty string, so an
        ' empty reply ends the method quietly.
        If Response_XML = Nothing Then
            Call EndProgressBar()
            Exit Sub
        End If

        Try
            ' Encoded CR/LF pairs are removed from the reply before it is parsed as XML.
            Response_XML = Response_XML.Replace("&#13;&#10;", "")
        Catch ex As Exception

        End Try

        Try

            Dim xmlObj As New XmlDocument()
            Try
                xmlObj.Load(New IO.StringReader(Response_XML))
            Catch ex As Exception
                ' When the reply cannot be parsed from the string, GetNewXMLFile is given the raw
                ' text, and the document is then loaded from the test_Db.XML path under
                ' pfFolderPath.
                GetNewXMLFile(Response_XML)
                xmlObj.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
            End Try

            Dim nodelist As XmlNodeList = xmlObj.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/LEDGER/LANGUAGENAME.LIST/NAME.LIST")

            ' Each NAME.LIST node overwrites LedgerName, so after the loop it holds the NAME of
            ' the last node, or keeps its earlier value if no node matched.
            For Each Node As XmlNode In nodelist
                LedgerName = Node.SelectSingleNode("NAME").InnerText
            Next

            Call EndProgressBar()
        Catch ex As Exception
            Call EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", OK, Exclamation)
            Exit Sub
        End Try

    End Sub

    Private Sub LoadGroupName1()

        ' Screen updating and alerts are turned off while the temporary sheet is built and
        ' deleted, and they are turned back on at the end.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        CboValue1.Items.Clear()
        Try

            Dim Viewname As String = Nothing
            Dim where As String = Nothing

            Dim TName As String = Nothing

            Viewname = "$Name as [Name],$Parent as [Parent]"
            ' The group text is joined into the filter as it stands, with no quotes around it. For
            ' example, the group Cash gives "Select $Name as [Name],$Parent as [Parent] from
            ' ListofAllLedgers where $Parent =Cash".
            where = "$Parent =" + Cbo_Group.SelectedItem.ToString() + ""
            TName = "ListofAllLedgers"

            StartProgressBar()

            Dim ODBCCon As Object = Nothing
            Dim ODBCRecs As Object = Nothing

            ' ODBC data sources are registered separately for 32-bit and 64-bit processes, so the
            ' pointer size picks the matching DSN.
            If IntPtr.Size = 4 Then
                '32-bit
                Try
                    ODBCCon = CreateObject("ADODB.Connection")
                    ODBCCon.Open("DSN=TallyODBC_9000;")
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", OK, Asterisk)
                    Exit Sub
                End Try
            ElseIf IntPtr.Size = 8 Then
                '64-bit
                Try
                    ODBCCon = CreateObject("ADODB.Connection")
                    ODBCCon.Open("DSN=TallyODBC64_9000;")
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", OK, Asterisk)
                    Exit Sub
                End Try
            End If

            Try
                ODBCRecs = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient. In the Open call, 1 is adOpenKeyset and 3 is adLockOptimistic.
                ODBCRecs.CursorLocation = 3
                ODBCRecs.Open("Select " & Viewname & " from  " & TName & " where " & where & "", ODBCCon, 1, 3)
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", OK, Asterisk)
                Exit Sub
            End Try

            ' Sheets.Add makes the new sheet active, and the steps below reach it only through
            ' ActiveSheet and Selection.
            Dim TempSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledger"
            Catch ex As Exception
            End Try

            Dim qt As Microsoft.Office.Interop.Excel.QueryTable
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=ODBCRecs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New DataSet
            ' Refresh writes the header row and data rows from A1 through the open connection, so
            ' the connection is closed only afterwards.
            qt.Refresh()
            ODBCCon.Close()
            ODBCCon = Nothing

            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()

                ' Removes "$" from the header cells in row 1 only, which is the range selected
                ' from A1 to its right.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, _
                            SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                            ReplaceFormat:=False)

                Viewname = "$Name as [Name],$Parent as [Parent]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

                ' End(xlDown) stops at the first blank cell, so only the block of names below the
                ' header is copied.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()

                Dim copiedString As String = System.Windows.Forms.Clipboard.GetText()
                Try
                    ' Trim also strips line breaks, so a copy of blank cells only becomes an empty
                    ' string and triggers the message below.
                    copiedString = copiedString.Replace("""", "").Trim
                Catch ex As Exception

                End Try
                Dim lines As String() = copiedString.Split(New String() {Environment.NewLine}, StringSplitOptions.None)

                If copiedString = Nothing Then
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("LedgerName not available under this GroupName, So please select another GroupName.", "eCAAT", OK, Asterisk)
                    Exit Sub
                End If

                For Each line As String In lines
                    CboValue1.Items.Add(line)
                Next

                ' The temporary sheet must be the selected one, because the next line deletes
                ' whatever sheets are selected. With DisplayAlerts off, Excel does this without
                ' asking.
                TempSheet.Select()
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
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

End Class
