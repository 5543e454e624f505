' Asks Tally for its List of Accounts export as XML, parses the reply and fills the ledger
' checklist, the ledger combo box and its autocomplete source with every ledger name found.
' LoadLedger and Btn_Load_Click run the same sequence, but only the button handler clears earlier
' entries first. RequestXML is assigned just before each Response_TallyRequest call. If the reply
' will not parse directly, GetNewXMLFile writes a copy without UDF tag lines to test_Db.XML and
' the document is loaded from that file instead.
Imports System.Xml
Partial Public Class DayBook_Ledger
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works line by line, so a line is dropped whole if it holds a UDF opening or closing tag,
    ''' even when other elements share it. Errors are swallowed, and the caller then loads the file
    ''' regardless.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                ' Deleting first means a failed write leaves no file, so the caller's load fails
                ' instead of reading an earlier run's copy.
                If IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If

            Catch ex As Exception

            End Try

            ' vbCrLf is listed first so a CR LF pair splits as one separator: "a" CR LF "b" gives
            ' {"a","b"} rather than an extra empty line.
            Dim lines() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim list As New List(Of String)(lines)

            ' Walks backwards so RemoveAt never shifts an index still to be visited.
            For i As Integer = list.Count - 1 To 0 Step -1
                If list(i).Contains("<UDF:") Or list(i).Contains("</UDF:") Then
                    list.RemoveAt(i)
                End If
            Next
            System.IO.File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", list)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Nothing is cleared here, so a second call adds every name again.
    ''' </summary>
    Public Sub LoadLedger()
        StartProgressBar2()

        Dim DayBook_LedgerXML As String = Nothing

        RequestXML = Nothing
        Try
            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>List of Accounts</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""List of Accounts"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            DayBook_LedgerXML = Nothing
            ' Any failure from this call is reported as a connection error, and the method exits
            ' after the progress bar is stopped.
            DayBook_LedgerXML = Response_TallyRequest()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        ' In VB, comparing a String to Nothing is also true for "", so an empty reply ends quietly
        ' without a message.
        If DayBook_LedgerXML = Nothing Then
            EndProgressBar()
        Else
            Try
                ' Removes only encoded CR LF pairs that appear together; a lone one stays.
                DayBook_LedgerXML = DayBook_LedgerXML.Replace("&#13;&#10;", "")
            Catch ex As Exception

            End Try

            Try
                Dim AllLedgerXml As New XmlDocument

                Try
                    ' The file fallback runs only when parsing in memory fails. If the fallback
                    ' load fails too, the outer handler shows the message.
                    AllLedgerXml.Load(New IO.StringReader(DayBook_LedgerXML))
                Catch ex As Exception
                    GetNewXMLFile(DayBook_LedgerXML)
                    AllLedgerXml.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                ' Each NAME.LIST yields one ledger from its first NAME child. A NAME.LIST without
                ' NAME throws at InnerText, leaving the names added so far.
                Dim LedgerNameList As XmlNodeList = AllLedgerXml.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/LEDGER/LANGUAGENAME.LIST/NAME.LIST")
                For Each LedgerXMLNode As XmlNode In LedgerNameList
                    ' LedgerName is a shared field; after the loop it holds the last name.
                    LedgerName = LedgerXMLNode.SelectSingleNode("NAME").InnerText
                    Chk_SelectLedger.Items.Add(LedgerName)
                    lst.Add(LedgerName)
                Next

                Try
                    ' Because lst is not cleared in this method, names it already held go into the
                    ' combo and autocomplete again.
                    For i As Integer = 0 To lst.Count - 1
                        Cbo_LedgerName.Items.Add(lst(i))
                    Next
                    MySource.AddRange(lst.ToArray())
                    Cbo_LedgerName.AutoCompleteCustomSource = MySource
                    Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception
                End Try
                EndProgressBar()

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Same steps as LoadLedger, plus clearing earlier entries and focusing the dropdown; keep the two in step.
    ''' </summary>
    Private Sub Btn_Load_Click(sender As Object, e As EventArgs) Handles Btn_Load.Click
        STartProgressBar()

        Dim DayBook_LedgerXML As String = Nothing

        RequestXML = Nothing
        Try
            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>List of Accounts</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""List of Accounts"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            DayBook_LedgerXML = Nothing
            DayBook_LedgerXML = Response_TallyRequest()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        If DayBook_LedgerXML = Nothing Then
            EndProgressBar()
        Else
            Try
                DayBook_LedgerXML = DayBook_LedgerXML.Replace("&#13;&#10;", "")
            Catch ex As Exception

            End Try

            Try
                Dim AllLedgerXml As New XmlDocument

                Try
                    AllLedgerXml.Load(New IO.StringReader(DayBook_LedgerXML))
                Catch ex As Exception
                    GetNewXMLFile(DayBook_LedgerXML)
                    AllLedgerXml.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                Dim LedgerNameList As XmlNodeList = AllLedgerXml.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/LEDGER/LANGUAGENAME.LIST/NAME.LIST")
                ' The old entries are cleared only after the document has loaded and been queried,
                ' so a failed load leaves the previous lists untouched.
                Chk_SelectLedger.Items.Clear()
                Cbo_LedgerName.Items.Clear()
                MySource.Clear()
                lst.Clear()
                For Each LedgerXMLNode As XmlNode In LedgerNameList
                    LedgerName = LedgerXMLNode.SelectSingleNode("NAME").InnerText
                    Chk_SelectLedger.Items.Add(LedgerName)
                    lst.Add(LedgerName)
                Next

                Try
                    For i As Integer = 0 To lst.Count - 1
                        Cbo_LedgerName.Items.Add(lst(i))
                    Next
                    MySource.AddRange(lst.ToArray())
                    Cbo_LedgerName.AutoCompleteCustomSource = MySource
                    Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception
                End Try
                EndProgressBar()
                ' Focus moves to the combo only on success, not on an error or an empty reply.
                Cbo_LedgerName.Focus()
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End If
    End Sub
End Class
