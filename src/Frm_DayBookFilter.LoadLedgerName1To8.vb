' Loads ledger names from the accounting server into eight combo boxes, CboValue1 through
' CboValue8, with one method per box and no other difference between them. Each method starts the
' progress bar and puts a fixed XML export envelope into the shared RequestXML field. It then
' calls Response_TallyRequest, strips escaped line breaks from the reply, parses it into an
' XmlDocument and appends each ledger's NAME text to its box. Every exit path, whether success,
' empty reply or error, calls EndProgressBar. The fields RequestXML and LedgerName are overwritten
' by whichever method ran last.
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Xml
Imports System.IO

Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports Microsoft.Win32


Partial Public Class Frm_DayBookFilter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills CboValue1. The box is never cleared, so existing items are kept and a second call
    ''' lists every ledger twice.
    ''' </summary>
    Private Sub LoadLedgerName1()

        ' The progress bar started here is closed by EndProgressBar on each path below, including
        ' both early exits, so any new exit must end it as well.
        StartProgressBar2()
        Dim Response As String = Nothing

        ' Response_TallyRequest is called with no arguments, so assigning the shared RequestXML
        ' field first is the only visible way the request reaches that call.
        RequestXML = Nothing
        Try
            ' The envelope asks for an Export of Data with ID List of Accounts in XML format, and
            ' the TDL REPORT with ISMODIFY="Yes" names that same report. All eight methods send
            ' this exact string.
            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>List of Accounts</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""List of Accounts"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            Response = Nothing
            ' Any exception from the request is shown as a connection error, and the method
            ' returns before anything is parsed or added.
            Response = Response_TallyRequest()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        ' In Visual Basic, comparing a String to Nothing with = is also true for "", so a null
        ' reply and an empty reply both end here with no message.
        If Response = Nothing Then

            EndProgressBar()
            Exit Sub
        End If
        Try
            ' Strips the escaped carriage-return and line-feed pair from the raw text before
            ' parsing. A name like "Cash&#13;&#10;" is added as "Cash".
            Response = Response.Replace("&#13;&#10;", "")
        Catch ex As Exception

        End Try

        Try
            Dim doc As New XmlDocument
            ' If the reply does not parse from memory, it is handed to GetNewXMLFile and then the
            ' fixed test_Db.XML path under pfFolderPath is loaded instead, so that call has to
            ' come before the second Load. If that Load fails too, the outer Catch reports it.
            Try
                doc.Load(New StringReader(Response))
            Catch ex As Exception
                GetNewXMLFile(Response)
                doc.Load(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
            End Try
            ' The XPath is absolute, so it matches from the document root. Each LEDGER under each
            ' TALLYMESSAGE may give one or more NAME.LIST nodes, and each match becomes one combo
            ' entry, in document order.
            Dim nodes As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/LEDGER/LANGUAGENAME.LIST/NAME.LIST")

            For Each node As XmlNode In nodes
                ' SelectSingleNode returns only the first NAME child, so a NAME.LIST holding
                ' <NAME>Cash</NAME><NAME>Petty</NAME> adds only "Cash". A NAME.LIST with no NAME
                ' child makes InnerText read from Nothing, which jumps to the outer Catch; names
                ' added before that stay in the box.
                LedgerName = node.SelectSingleNode("NAME").InnerText
                ' LedgerName is a field shared by all eight methods, and after the loop it holds
                ' the last name added.
                CboValue1.Items.Add(LedgerName)
            Next
            ' This call runs only when every match was added; if the loop throws, the Catch below
            ' ends the bar instead.
            EndProgressBar()
        Catch ex As Exception
            ' Parse and lookup errors show a warning with the exception text. By this point some
            ' names may already be in the box.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)

        End Try

    End Sub

    ''' <summary>
    ''' Runs the same steps as LoadLedgerName1 with CboValue2 as the target. A change to the
    ''' request, the XPath or the fallback belongs in all eight methods to keep the boxes
    ''' consistent.
    ''' </summary>
    Private Sub LoadLedgerName2()

        StartProgressBar2()
        Dim Response As String = Nothing

        RequestXML = Nothing
        Try
            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>List of Accounts</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""List of Accounts"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            Response = Nothing
            Response = Response_TallyRequest()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        ' A null or empty reply leaves CboValue2 unchanged.
        If Response = Nothing Then

            EndProgressBar()
            Exit Sub
        End If
        Try
            ' Only the exact escaped pair is removed. A lone &#13; or &#10; stays in the text, and
            ' the parser decodes it into a control character inside the name.
            Response = Response.Replace("&#13;&#10;", "")
        Catch ex As Exception

        End Try

        Try
            Dim doc As New XmlDocument
            Try
                doc.Load(New StringReader(Response))
            Catch ex As Exception
                ' The fallback path is fixed, so every method reads and loads the same
                ' test_Db.XML.
                GetNewXMLFile(Response)
                doc.Load(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
            End Try

            Dim nodes As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/LEDGER/LANGUAGENAME.LIST/NAME.LIST")

            For Each node As XmlNode In nodes
                LedgerName = node.SelectSingleNode("NAME").InnerText
                CboValue2.Items.Add(LedgerName)
            Next
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub

    ''' <summary>
    ''' Runs the same steps as LoadLedgerName1, filling CboValue3.
    ''' </summary>
    Private Sub LoadLedgerName3()

        StartProgressBar2()
        Dim Response As String = Nothing

        RequestXML = Nothing
        Try
            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>List of Accounts</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""List of Accounts"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            Response = Nothing
            Response = Response_TallyRequest()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        ' Both null and "" end the method here, with no message shown.
        If Response = Nothing Then

            EndProgressBar()
            Exit Sub
        End If
        Try
            Response = Response.Replace("&#13;&#10;", "")
        Catch ex As Exception

        End Try

        Try
            Dim doc As New XmlDocument
            Try
                doc.Load(New StringReader(Response))
            Catch ex As Exception
                GetNewXMLFile(Response)
                doc.Load(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
            End Try

            ' Returns an empty list when the reply has none of these elements, so the box gets no
            ' new items and the bar still ends normally.
            Dim nodes As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/LEDGER/LANGUAGENAME.LIST/NAME.LIST")

            For Each node As XmlNode In nodes
                LedgerName = node.SelectSingleNode("NAME").InnerText
                CboValue3.Items.Add(LedgerName)
            Next
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub

    ''' <summary>
    ''' Runs the same steps as LoadLedgerName1, filling CboValue4.
    ''' </summary>
    Private Sub LoadLedgerName4()

        StartProgressBar2()
        Dim Response As String = Nothing

        RequestXML = Nothing
        Try
            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>List of Accounts</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""List of Accounts"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            Response = Nothing
            ' The reply comes from whatever request sits in RequestXML at call time, which was
            ' assigned just above.
            Response = Response_TallyRequest()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        If Response = Nothing Then

            EndProgressBar()
            Exit Sub
        End If
        Try
            Response = Response.Replace("&#13;&#10;", "")
        Catch ex As Exception

        End Try

        Try
            Dim doc As New XmlDocument
            Try
                doc.Load(New StringReader(Response))
            Catch ex As Exception
                GetNewXMLFile(Response)
                doc.Load(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
            End Try

            Dim nodes As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/LEDGER/LANGUAGENAME.LIST/NAME.LIST")

            For Each node As XmlNode In nodes
                LedgerName = node.SelectSingleNode("NAME").InnerText
                ' Items are appended after any already present in CboValue4.
                CboValue4.Items.Add(LedgerName)
            Next
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub

    ''' <summary>
    ''' Runs the same steps as LoadLedgerName1, filling CboValue5.
    ''' </summary>
    Private Sub LoadLedgerName5()

        StartProgressBar2()
        Dim Response As String = Nothing

        RequestXML = Nothing
        Try
            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>List of Accounts</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""List of Accounts"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            Response = Nothing
            Response = Response_TallyRequest()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        If Response = Nothing Then

            EndProgressBar()
            Exit Sub
        End If
        Try
            Response = Response.Replace("&#13;&#10;", "")
        Catch ex As Exception

        End Try

        Try
            Dim doc As New XmlDocument
            Try
                ' A parse failure here goes to the file fallback, not to the warning; only a
                ' failure of the fallback Load reaches the outer Catch.
                doc.Load(New StringReader(Response))
            Catch ex As Exception
                GetNewXMLFile(Response)
                doc.Load(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
            End Try

            Dim nodes As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/LEDGER/LANGUAGENAME.LIST/NAME.LIST")

            For Each node As XmlNode In nodes
                LedgerName = node.SelectSingleNode("NAME").InnerText
                CboValue5.Items.Add(LedgerName)
            Next
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub

    ''' <summary>
    ''' Runs the same steps as LoadLedgerName1, filling CboValue6.
    ''' </summary>
    Private Sub LoadLedgerName6()

        StartProgressBar2()
        Dim Response As String = Nothing

        RequestXML = Nothing
        Try
            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>List of Accounts</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""List of Accounts"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            Response = Nothing
            Response = Response_TallyRequest()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        If Response = Nothing Then

            EndProgressBar()
            Exit Sub
        End If
        Try
            Response = Response.Replace("&#13;&#10;", "")
        Catch ex As Exception

        End Try

        Try
            Dim doc As New XmlDocument
            Try
                doc.Load(New StringReader(Response))
            Catch ex As Exception
                GetNewXMLFile(Response)
                doc.Load(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
            End Try

            Dim nodes As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/LEDGER/LANGUAGENAME.LIST/NAME.LIST")

            For Each node As XmlNode In nodes
                ' A NAME.LIST without a NAME child stops the loop at this line, leaving CboValue6
                ' partly filled.
                LedgerName = node.SelectSingleNode("NAME").InnerText
                CboValue6.Items.Add(LedgerName)
            Next
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub

    ''' <summary>
    ''' Runs the same steps as LoadLedgerName1, filling CboValue7.
    ''' </summary>
    Private Sub LoadLedgerName7()

        StartProgressBar2()
        Dim Response As String = Nothing

        RequestXML = Nothing
        Try
            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>List of Accounts</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""List of Accounts"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            Response = Nothing
            Response = Response_TallyRequest()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        If Response = Nothing Then

            EndProgressBar()
            Exit Sub
        End If
        Try
            Response = Response.Replace("&#13;&#10;", "")
        Catch ex As Exception

        End Try

        Try
            Dim doc As New XmlDocument
            Try
                doc.Load(New StringReader(Response))
            Catch ex As Exception
                GetNewXMLFile(Response)
                doc.Load(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
            End Try

            ' Ledgers that are not nested under TALLYMESSAGE inside DATA do not match this path
            ' and are not listed.
            Dim nodes As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/LEDGER/LANGUAGENAME.LIST/NAME.LIST")

            For Each node As XmlNode In nodes
                LedgerName = node.SelectSingleNode("NAME").InnerText
                CboValue7.Items.Add(LedgerName)
            Next
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub

    ''' <summary>
    ''' Runs the same steps as LoadLedgerName1, filling CboValue8.
    ''' </summary>
    Private Sub LoadLedgerName8()

        StartProgressBar2()
        Dim Response As String = Nothing

        RequestXML = Nothing
        Try
            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>List of Accounts</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""List of Accounts"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            Response = Nothing
            ' Errors from the request go to the Information-icon message below. Parse errors later
            ' use the Warning icon, which is how the two failure kinds can be told apart on
            ' screen.
            Response = Response_TallyRequest()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        If Response = Nothing Then

            EndProgressBar()
            Exit Sub
        End If
        Try
            Response = Response.Replace("&#13;&#10;", "")
        Catch ex As Exception

        End Try

        Try
            Dim doc As New XmlDocument
            Try
                doc.Load(New StringReader(Response))
            Catch ex As Exception
                GetNewXMLFile(Response)
                doc.Load(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
            End Try

            Dim nodes As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/LEDGER/LANGUAGENAME.LIST/NAME.LIST")

            For Each node As XmlNode In nodes
                LedgerName = node.SelectSingleNode("NAME").InnerText
                CboValue8.Items.Add(LedgerName)
            Next
            ' The bar is ended only after the last item is added to CboValue8.
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub

End Class
