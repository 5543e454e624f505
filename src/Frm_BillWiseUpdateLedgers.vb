' Reads the active sheet's ledger rows and builds an XML import envelope that sets a bill-wise
' value and a credit period for each ledger. It then either saves the envelope as a timestamped
' file or posts it over HTTP to port 9000 on this machine's IPv4 address, and reports the counts
' in the reply. Both entry points, btn_Ok_Click and PerformFunction, set actWorksheet before
' calling import_BillWiseLedgers_to_Tally, which activates that sheet by name. The import reorders
' rows with SortDataInorder, escapes & and double quotes in the cells themselves with
' change_symbol, and reads columns A to D from row 2 down. It restores the cells with
' undo_change_symbol on both the normal and the failure path. The public fields all, AsXMlData and
' savePAth are shared state through which a caller of PerformFunction chooses its display mode and
' file output.
Imports System.IO
Imports System.Text
Imports System.Net
Imports Microsoft.Office.Interop
Public Class Frm_BillWiseUpdateLedgers
    ''' <summary>
    ''' Set to True after an XML file is written and on the push's failure paths; an "Unknown
    ''' Request" reply sets exitStatusG instead.
    ''' </summary>
    Private exitStatus As Boolean = False
    ''' <summary>
    ''' True only for a run started by PerformFunction: results then go to a Frm_MessageBox dialog,
    ''' and ScreenUpdating and DisplayAlerts stay off when the import ends instead of being
    ''' restored.
    ''' </summary>
    Private all As Boolean = False
    ''' <summary>
    ''' When True, the import writes the XML to savePAth even if rb_XML is not checked.
    ''' </summary>
    Public AsXMlData As Boolean = False
    ''' <summary>
    ''' Folder the XML file is written into; the browse button copies the dialog's choice here, and
    ''' a caller of PerformFunction can set it directly.
    ''' </summary>
    Public savePAth As String = Nothing
    ''' <summary>
    ''' Name of the sheet the import activates; it must be set before
    ''' import_BillWiseLedgers_to_Tally runs, because that method looks the sheet up by this name.
    ''' </summary>
    Dim actWorksheet As String = Nothing
    Public fileNAme As String = Nothing
    ''' <summary>
    ''' Takes the currently active sheet and imports it without the empty-sheet, folder or
    ''' sample-data checks that btn_Ok_Click makes. Any exception is swallowed, so the caller gets
    ''' no signal of failure.
    ''' </summary>
    Public Sub PerformFunction()
        Try
            actWorksheet = Globals.ThisAddIn.Application.ActiveSheet.Name
            all = True
            Call import_BillWiseLedgers_to_Tally()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Case-insensitive test of cell A1 against the header text, so "LEDGER NAME" passes; an empty
    ''' A1 reads as "" and fails.
    ''' </summary>
    Public Function ValidateIfContainsLedgers() As Boolean
        Dim updateLedger As Boolean = False
        If LCase(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value) = LCase("Ledger Name") Then
            updateLedger = True
        End If
        Return updateLedger
    End Function
    ''' <summary>
    ''' The checks run in this order: a non-empty sheet, then a folder when XML output is chosen,
    ''' then the sample-data prompt. Only after all of them pass, and only with rb_CurrentWorksheet
    ''' checked, does the import run.
    ''' </summary>
    Private Sub btn_Ok_Click(sender As Object, e As EventArgs) Handles btn_Ok.Click
        Try
            actWorksheet = Globals.ThisAddIn.Application.ActiveSheet.Name
            Call ValidateWorksheetIsNotEmpty()
            If workSheetNotEmpty = False Then
                MessageBox.Show("The Current worksheet is empty", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                ' Only the text box is tested here; the path the file is actually written to comes
                ' from savePAth.
                If rb_XML.Checked = True And (txt_FolderPath.Text = "") Then
                    MessageBox.Show("Please select the folder to save the xml file.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Exit Sub
                End If
                If CheckIfSampleDataImport() = True Then
                    ' Answering Yes falls through to the import; any other answer restores Excel's
                    ' settings and closes the form.
                    If MessageBox.Show("The selected data is the sample data.Do you still want to import?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                    Else
                        ' CheckIfSampleDataImport turned ScreenUpdating and DisplayAlerts off,
                        ' which is why they are turned back on before closing.
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Me.Close()
                        Exit Sub
                    End If
                End If

                If rb_CurrentWorksheet.Checked = True Then
                    actWorksheet = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Call import_BillWiseLedgers_to_Tally()
                End If
                Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
                Try
                    ' Brings the Excel window forward by its title; if no window matches, the
                    ' error is ignored.
                    AppActivate("Microsoft excel")
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception
            ' Any failure in the checks or the import restores the cursor, alerts and screen
            ' updating before the form closes.
            Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Me.Close()
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when rows 2 and 3 together give two matches against the two built-in name
    ''' and parent pairs. Unlike ValidateIfContainsLedgers, the A1 header test here is
    ''' case-sensitive, so a sheet with a lower-case header is never treated as sample data.
    ''' </summary>
    Protected Function CheckIfSampleDataImport() As Boolean
        Try
            Dim ifContainsdata As Boolean = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim existingVoucherNumber As String = Nothing
            Dim SameEntry As Integer = 0
            Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet.Select()
            If Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "Ledger Name" Then
                Dim NameOfLedger As String = Nothing
                Dim Parent As String = Nothing

                ' Example: if row 2 matches the first pair and row 3 the second, the count is 2
                ' and the result is True; if row 3 is anything else, the count is 1 and the result
                ' is False. The same pair appearing in both rows also counts 2.
                For i = 2 To 3
                    ' An empty cell gives Nothing, which reads as "" and matches no sample row.
                    NameOfLedger = Convert.ToString(Globals.ThisAddIn.Application.ActiveSheet.Range("A" & i).Value)
                    Parent = Convert.ToString(Globals.ThisAddIn.Application.ActiveSheet.Range("B" & i).Value)
                    Try

                        If NameOfLedger = "Accum. Dep. on Airconditioner" And Parent = "Accumulated Depreciation on Fixed Assets" Then
                            SameEntry = SameEntry + 1
                        ElseIf NameOfLedger = "Accum. Dep. on Building" And Parent = "PrimaryAccumulated Depreciation on Fixed Assets" Then
                            SameEntry = SameEntry + 1
                        End If
                    Catch ex As Exception
                    End Try
                Next
            End If
            If SameEntry = 2 Then
                ifContainsdata = True
            End If
            Return ifContainsdata
        Catch ex As Exception
            ' On an exception the function ends without a Return, so it yields False and the
            ' caller skips the sample-data prompt.
            EndPrb()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show("Could not identify column name in the template.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Function
    ''' <summary>
    ''' Sends the XML built by import_BillWiseLedgers_to_Tally and turns the reply into
    ''' dgv_StatsMasters rows and a summary string. Every path calls EndPrb before showing its
    ''' message, and a reply with any line error or a nonzero error count is reported as a failed
    ''' post.
    ''' </summary>
    Private Sub TallyPushData(ByVal XMLData As String)
        Dim request As WebRequest = Nothing
        Dim data As String = ""
        data = XMLData
        Dim hostName As String
        Try
            ' The target host is the first IPv4 address that the local host name resolves to; IPv6
            ' entries are passed over.
            hostName = System.Net.Dns.GetHostName()
            Dim ipEntry As IPHostEntry = System.Net.Dns.GetHostEntry(hostName)

            Dim ipAddress As String = ipEntry.AddressList.
              FirstOrDefault(Function(ip) ip.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork)?.ToString()

            request = WebRequest.Create("http://" + ipAddress + ":9000")
        Catch ex As Exception
            ' A failure resolving the name or building the request ends the push here, before
            ' anything is sent.
            exitStatus = True
            EndPrb()
            MessageBox.Show("Unable to connect to the tally server", "Bill-Wise Ledgers", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        DirectCast(request, HttpWebRequest).UserAgent = ".NET Framework Example Client"
        request.Method = "POST"
        Dim strXml As String = data
        ' ContentLength must be the UTF-8 byte count, not the string length: a name containing "é"
        ' adds one character but two bytes, and a shorter length would cut the body.
        Dim byteData As Byte() = Encoding.UTF8.GetBytes(strXml)
        request.ContentType = "application/strXml-www-form-urlencoded"
        request.ContentLength = byteData.Length
        Try
            Dim postreqstream As Stream = request.GetRequestStream()
            postreqstream.Write(byteData, 0, byteData.Length)
            postreqstream.Close()
            Dim postresponse As WebResponse
            ' GetResponse throws for an HTTP error status, which lands in the outer catch with its
            ' connection message.
            postresponse = request.GetResponse()
            Dim postreqreader As StreamReader
            Dim tallyresponse As String = DirectCast(postresponse, HttpWebResponse).StatusDescription.ToString

            ' The request-stream variable is reused to hold the response stream.
            postreqstream = postresponse.GetResponseStream()
            postreqreader = New StreamReader(postreqstream)
            Dim xmlstrresponse As String
            xmlstrresponse = postreqreader.ReadToEnd.ToString()
            ' Matches only this exact text, including the trailing CRLF.
            If xmlstrresponse = "<RESPONSE>Unknown Request, cannot be processed</RESPONSE>" & vbCrLf Then
                EndPrb()
                exitStatusG = True
                MessageBox.Show("Unknown Request, cannot be processed.", "Bill-Wise Ledgers", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                postresponse.Close()
                Exit Sub
            End If
            Dim iLast As Integer = 0
            ' InStrRev is 1-based and returns 0 when the tag is absent, so 0 means the reply has
            ' no line errors.
            iLast = InStrRev(xmlstrresponse, "<LINEERROR>")
            Dim xmlstr As String = Nothing
            Dim exitstatuss As String = Nothing
            Dim ResValue As String
            Dim bConError As Boolean
            exitstatuss = ""
            Dim dt As New System.Data.DataTable()
            xmlstr = xmlstrresponse
            ' Matches an ERRORS element whose count starts with 1 to 9, such as "<ERRORS>2" or
            ' "<ERRORS>10"; "<ERRORS>0" does not match.
            bConError = System.Text.RegularExpressions.Regex.IsMatch(xmlstr, "<ERRORS>[1-9]")
            Dim sIndex As Integer = 1
            Dim markAsIndex As Integer = 1
            Dim DesctxtOut As String = Nothing
            ' The success branch runs only with no <LINEERROR> and an ERRORS count of 0. Every
            ' other reply goes to the error branch.
            If iLast = 0 And bConError = False Then
                Try
                    Dim sTag As String = "<DATA>"
                    Dim eTag As String = "</DATA>"
                    sIndex = xmlstr.IndexOf("<DATA>")
                    markAsIndex = xmlstr.IndexOf("</DATA>")
                    ' IndexOf is 0-based and Mid is 1-based, hence the +1. For
                    ' "<DATA><X/></DATA>", sIndex is 0 and markAsIndex is 10, so Mid starts at 7,
                    ' takes 4 characters and returns "<X/>".
                    ResValue = Mid(xmlstr, sIndex + sTag.Length + 1, markAsIndex - sIndex - sTag.Length)
                    Dim ds = New DataSet()
                    ' The text between the DATA tags must parse as XML, and its first table needs
                    ' Created, Altered, Combined, Ignored and Deleted columns; otherwise the row
                    ' reads below throw into the catch.
                    ds.ReadXml(New StringReader(ResValue))
                    dt = ds.Tables(0)
                    ' The first row carries only the Name. The first nonzero counter fills that
                    ' row's Action and Count, and each later nonzero counter adds a new row.
                    dgv_StatsMasters.Rows.Add()
                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Name") = "Bill-Wise Ledgers"
                    For Each row As DataRow In dt.Rows
                        ' Counters are compared as text against "0", so a blank value, which reads
                        ' as "", is listed. Example: Created 3 and Altered 2 give a row Created/3,
                        ' then a row Altered/2, and a summary with "Created :3" and "Altered :2"
                        ' on separate lines.
                        If row("Created").ToString <> "0" Then
                            exitstatuss = exitstatuss & "Created :" & row("Created").ToString & vbCrLf
                            Try
                                ' An unset Action that reads as "" counts as empty, since VB's
                                ' string = treats Nothing and "" alike. If reading Action throws,
                                ' the catch below writes the counter to a fresh row instead.
                                If dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action").ToString = Nothing Then
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action") = "Created"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Count") = row("Created").ToString
                                Else
                                    dgv_StatsMasters.Rows.Add()
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Name") = "Bill-Wise Ledgers"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action") = "Created"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Count") = row("Created").ToString
                                End If
                            Catch ex As Exception
                                dgv_StatsMasters.Rows.Add()
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Name") = "Bill-Wise Ledgers"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action") = "Created"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Count") = row("Created").ToString
                            End Try
                        End If
                        ' Same fill-or-add rule as for Created, applied to the Altered counter.
                        If row("Altered").ToString <> "0" Then
                            exitstatuss = exitstatuss & "Altered :" & row("Altered").ToString & vbCrLf
                            Try
                                If dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action").ToString = Nothing Then
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action") = "Altered"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Count") = row("Altered").ToString
                                Else
                                    dgv_StatsMasters.Rows.Add()
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Name") = "Bill-Wise Ledgers"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action") = "Altered"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Count") = row("Altered").ToString
                                End If
                            Catch ex As Exception
                                dgv_StatsMasters.Rows.Add()
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Name") = "Bill-Wise Ledgers"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action") = "Altered"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Count") = row("Altered").ToString
                            End Try
                        End If
                        If row("Combined").ToString <> "0" Then
                            exitstatuss = exitstatuss & "Combined :" & row("Combined").ToString & vbCrLf
                            Try
                                If dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action").ToString = Nothing Then
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action") = "Combined"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Count") = row("Combined").ToString
                                Else
                                    dgv_StatsMasters.Rows.Add()
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Name") = "Bill-Wise Ledgers"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action") = "Combined"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Count") = row("Combined").ToString
                                End If
                            Catch ex As Exception
                                dgv_StatsMasters.Rows.Add()
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Name") = "Bill-Wise Ledgers"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action") = "Combined"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Count") = row("Combined").ToString
                            End Try
                        End If
                        If row("Ignored").ToString <> "0" Then
                            exitstatuss = exitstatuss & "Ignored :" & row("Ignored").ToString & vbCrLf
                            Try
                                If dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action").ToString = Nothing Then
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action") = "Ignored"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Count") = row("Ignored").ToString
                                Else
                                    dgv_StatsMasters.Rows.Add()
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Name") = "Bill-Wise Ledgers"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action") = "Ignored"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Count") = row("Ignored").ToString
                                End If
                            Catch ex As Exception
                                dgv_StatsMasters.Rows.Add()
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Name") = "Bill-Wise Ledgers"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action") = "Ignored"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Count") = row("Ignored").ToString
                            End Try
                        End If
                        If row("Deleted").ToString <> "0" Then
                            exitstatuss = exitstatuss & "Deleted :" & row("Deleted").ToString & vbCrLf
                            Try
                                If dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action").ToString = Nothing Then
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action") = "Deleted"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Count") = row("Deleted").ToString
                                Else
                                    dgv_StatsMasters.Rows.Add()
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Name") = "Bill-Wise Ledgers"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action") = "Deleted"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Count") = row("Deleted").ToString
                                End If
                            Catch ex As Exception
                                dgv_StatsMasters.Rows.Add()
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Name") = "Bill-Wise Ledgers"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action") = "Deleted"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Count") = row("Deleted").ToString
                            End Try
                        End If
                    Next
                Catch ex As Exception
                    ' A parse failure closes only the response and returns, skipping the stream
                    ' cleanup below.
                    EndPrb()
                    MessageBox.Show("Please check tally.imp file for details", "Bill-Wise Ledgers", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    postresponse.Close()
                    Exit Sub
                End Try
                postreqreader.Close()
                postreqstream.Close()
                postresponse.Close()
                byteData = Nothing
                tallyresponse = Nothing
                xmlstrresponse = Nothing
                tallyresponse = Nothing
                postreqstream = Nothing

                EndPrb()
                Try
                    ' Brings Excel forward first and then puts this form on top, before the
                    ' summary is shown.
                    AppActivate("Microsoft excel")
                Catch ex As Exception

                End Try
                Try
                    Me.TopMost = True
                    Me.Activate()
                Catch ex As Exception

                End Try
                ' In a run started by PerformFunction the summary goes to Frm_MessageBox; if every
                ' counter was "0", the text shown is empty.
                If all Then
                    Dim myMs As New Frm_MessageBox
                    myMs.Text = "Bill-Wise Ledgers"
                    myMs.lbl_Message.Text = exitstatuss
                    myMs.ShowDialog()
                Else
                    MessageBox.Show(exitstatuss, "Bill-Wise Ledgers", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End If

            Else
                Try

                    Dim xErr As String
                    xErr = Nothing
                    Dim sTag As String = "<DATA>"
                    Dim eTag As String = "<DESC>"
                    ' The failure reply is cut from just after <DATA> up to the first <DESC>, then
                    ' wrapped in a new DATA element so it parses as one document. If <DESC> is
                    ' absent, IndexOf gives -1, the length goes negative, Mid throws, and the
                    ' catch below runs.
                    sIndex = xmlstr.IndexOf("<DATA>")
                    markAsIndex = xmlstr.IndexOf("<DESC>")
                    DesctxtOut = Mid(xmlstr, sIndex + sTag.Length + 1, markAsIndex - sIndex - sTag.Length)

                    Dim ds3 = New DataSet()
                    ds3.ReadXml(New StringReader("<DATA>" & vbCrLf & DesctxtOut & vbCrLf & "</DATA>"))
                    dt = ds3.Tables(0)
                    dgv_StatsMasters.Rows.Add()
                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Name") = "Bill-Wise Ledgers"
                    For Each row As DataRow In dt.Rows
                        If row("Created").ToString <> "0" Then
                            exitstatuss = exitstatuss & "Created :" & row("Created").ToString & vbCrLf
                            Try
                                If dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action").ToString = Nothing Then
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action") = "Created"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Count") = row("Created").ToString
                                Else
                                    dgv_StatsMasters.Rows.Add()
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Name") = "Bill-Wise Ledgers"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action") = "Created"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Count") = row("Created").ToString
                                End If
                            Catch ex As Exception
                                dgv_StatsMasters.Rows.Add()
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Name") = "Bill-Wise Ledgers"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action") = "Created"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Count") = row("Created").ToString
                            End Try
                        End If
                        If row("Altered").ToString <> "0" Then
                            exitstatuss = exitstatuss & "Altered :" & row("Altered").ToString & vbCrLf
                            Try
                                If dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action").ToString = Nothing Then
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action") = "Altered"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Count") = row("Altered").ToString
                                Else
                                    dgv_StatsMasters.Rows.Add()
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Name") = "Bill-Wise Ledgers"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action") = "Altered"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Count") = row("Altered").ToString
                                End If
                            Catch ex As Exception
                                dgv_StatsMasters.Rows.Add()
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Name") = "Bill-Wise Ledgers"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action") = "Altered"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Count") = row("Altered").ToString
                            End Try
                        End If
                        If row("Combined").ToString <> "0" Then
                            exitstatuss = exitstatuss & "Combined :" & row("Combined").ToString & vbCrLf
                            Try
                                If dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action").ToString = Nothing Then
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action") = "Combined"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Count") = row("Combined").ToString
                                Else
                                    dgv_StatsMasters.Rows.Add()
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Name") = "Bill-Wise Ledgers"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action") = "Combined"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Count") = row("Combined").ToString
                                End If
                            Catch ex As Exception
                                dgv_StatsMasters.Rows.Add()
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Name") = "Bill-Wise Ledgers"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action") = "Combined"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Count") = row("Combined").ToString
                            End Try
                        End If
                        If row("Ignored").ToString <> "0" Then
                            exitstatuss = exitstatuss & "Ignored :" & row("Ignored").ToString & vbCrLf
                            Try
                                If dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action").ToString = Nothing Then
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action") = "Ignored"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Count") = row("Ignored").ToString
                                Else
                                    dgv_StatsMasters.Rows.Add()
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Name") = "Bill-Wise Ledgers"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action") = "Ignored"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Count") = row("Ignored").ToString
                                End If
                            Catch ex As Exception
                                dgv_StatsMasters.Rows.Add()
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Name") = "Bill-Wise Ledgers"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action") = "Ignored"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Count") = row("Ignored").ToString
                            End Try
                        End If
                        If row("Deleted").ToString <> "0" Then
                            exitstatuss = exitstatuss & "Deleted :" & row("Deleted").ToString & vbCrLf
                            Try
                                If dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action").ToString = Nothing Then
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action") = "Deleted"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Count") = row("Deleted").ToString
                                Else
                                    dgv_StatsMasters.Rows.Add()
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Name") = "Bill-Wise Ledgers"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action") = "Deleted"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Count") = row("Deleted").ToString
                                End If
                            Catch ex As Exception
                                dgv_StatsMasters.Rows.Add()
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Name") = "Bill-Wise Ledgers"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Action") = "Deleted"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1)("Count") = row("Deleted").ToString
                            End Try
                        End If
                        ' Line errors are read from a LINEERROR column in the same table; a table
                        ' without that column throws into the catch.
                        If row("LINEERROR").ToString <> "" Then
                            exitstatuss = exitstatuss & "Error :" & row("LINEERROR").ToString & vbCrLf
                        End If

                    Next
                Catch ex As Exception
                    ' After a parse failure the code carries on, so the user sees this message and
                    ' then the "Failed to POST" one.
                    EndPrb()
                    exitStatus = True
                    MessageBox.Show("Please check tally.imp for details.", "Bill-Wise Ledgers", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End Try
                ' exitStatus is set for every failure reply, whether or not it parsed.
                exitStatus = True
                EndPrb()
                Try
                    AppActivate("Microsoft excel")
                Catch ex As Exception

                End Try
                Try
                    Me.TopMost = True
                    Me.Activate()
                Catch ex As Exception

                End Try
                MessageBox.Show("Failed to POST! ," & exitstatuss, "Bill-Wise Ledgers", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                postresponse.Close()
            End If

        Catch ex As Exception
            ' Reached by any failure in sending, receiving or reading the reply, including an HTTP
            ' error status.
            exitStatus = True
            EndPrb()
            MessageBox.Show("Unable to connect to the tally server", "Bill-Wise Ledgers", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Builds one import envelope with a LEDGER element for each kept data row and hands it either
    ''' to file output or to TallyPushData. The order of steps matters: the sheet is sorted, counter
    ''' is read, change_symbol escapes the cells, and undo_change_symbol runs after output on both
    ''' the success and the catch path.
    ''' </summary>
    Public Sub import_BillWiseLedgers_to_Tally()
        Try
            ' actWorksheet must already be set; a name that is not in the workbook throws and
            ' takes the catch path.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(actWorksheet).Activate
            WINCER_PF.processThread.Show("Enabling Bill-wise for the ledgers...Please wait.")
            Dim cLedgerName As String = Nothing
            Dim bParent As String = Nothing
            Dim counter As Integer = 1
            Dim sEvalu As String = Nothing
            Dim sCredit As String = Nothing
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' SortDataInorder adds a helper column and then deletes it, so the row count is read
            ' only after it finishes.
            SortDataInorder()
            ' counter is the used range's row count, which equals the last row number only when
            ' the used range starts in row 1.
            counter = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

            Dim strXml As String = ""
            strXml = "<ENVELOPE>" & vbCrLf
            strXml = strXml & "<HEADER>" & vbCrLf
            strXml = strXml & "<VERSION>1</VERSION>" & vbCrLf
            strXml = strXml & "<TALLYREQUEST>Import</TALLYREQUEST>" & vbCrLf
            strXml = strXml & "<TYPE>Data</TYPE>" & vbCrLf
            strXml = strXml & "<ID>All Masters</ID>" & vbCrLf
            strXml = strXml & "</HEADER>" & vbCrLf
            strXml = strXml & "<BODY>" & vbCrLf
            strXml = strXml & "<DESC>" & vbCrLf
            strXml = strXml & "<STATICVARIABLES>" & vbCrLf
            strXml = strXml & "<IMPORTDUPS>@@DupIgnoreCombine</IMPORTDUPS>" & vbCrLf
            strXml = strXml & "</STATICVARIABLES>" & vbCrLf
            strXml = strXml & "</DESC>" & vbCrLf
            strXml = strXml & "<DATA>" & vbCrLf
            strXml = strXml & "<TALLYMESSAGE>" & vbCrLf
            ' Escaping happens in the sheet before any cell is read, so every value read below
            ' already has & and " escaped.
            Call change_symbol()
            ' i starts at 1 and is increased before use, so rows 2 to counter are read and the
            ' header row is skipped; for example, counter 4 reads rows 2, 3 and 4.
            Dim i As Double = 1
            While i < counter
                i = i + 1
                cLedgerName = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Value
                bParent = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 2).Value
                sEvalu = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 3).Value
                sCredit = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 4).Value
                Try
                    ' A credit period such as 30 becomes "30 Days"; a blank cell stays blank.
                    If sCredit <> "" Then
                        sCredit = sCredit + " Days"
                    Else
                        sCredit = ""
                    End If
                Catch ex As Exception
                End Try

                Try
                    ' Rows with an empty column C are left out of the envelope entirely.
                    If sEvalu = Nothing Or sEvalu = "" Then
                        GoTo SkipLedger
                    End If
                Catch ex As Exception

                End Try

                ' The name sits inside a double-quoted attribute, which is why change_symbol turns
                ' quotes into &quot;.
                cLedgerName = Replace(Replace(cLedgerName, "<", "&lt;"), ">", "&gt;")
                ' These run after change_symbol has already escaped &, so the & in each new "&lt;"
                ' is not escaped again; for example, a sheet name "A & B <x>" ends up as "A &amp;
                ' B &lt;x&gt;".
                bParent = Replace(Replace(bParent, "<", "&lt;"), ">", "&gt;")
                ' Each kept row becomes one LEDGER element with ACTION Alter: column A gives the
                ' name, B the parent, C the ISBILLWISEON value exactly as typed, and D the credit
                ' period.
                strXml = strXml & "<LEDGER NAME=""" & cLedgerName & """ ACTION=""Alter"">" & vbCrLf
                strXml = strXml & "<NAME.LIST><NAME> " & cLedgerName & "</NAME></NAME.LIST>" & vbCrLf
                strXml = strXml & "<PARENT>" & bParent & "</PARENT>" & vbCrLf
                strXml = strXml & "<BILLCREDITPERIOD>" & sCredit & "</BILLCREDITPERIOD>" & vbCrLf
                strXml = strXml & "<ISBILLWISEON>" & sEvalu & "</ISBILLWISEON>" & vbCrLf
                strXml = strXml & "</LEDGER>" & vbCrLf
SkipLedger:
            End While

            strXml = strXml + "</TALLYMESSAGE>" & vbCrLf
            strXml = strXml + "</DATA>" & vbCrLf
            strXml = strXml + "</BODY>" & vbCrLf
            strXml = strXml + "</ENVELOPE>"
            ' File output is chosen either by the radio button or by AsXMlData set from a caller.
            If rb_XML.Checked = True Or AsXMlData = True Then
                ' The file name carries the day, month abbreviation, year, hour, minute and
                ' second, so two runs within the same second produce the same path and the second
                ' run hits the "File already exists" branch.
                Dim fullPath As String = savePAth + "\BillWiseLedgers_" + DateTime.Now.ToString("dd_MMM_yyyy_HH_mm_ss") + ".xml"
                If Not File.Exists(fullPath) Then
                    File.WriteAllText(fullPath, strXml)
                    EndPrb()
                    If all Then
                        Dim myMs As New Frm_MessageBox
                        myMs.Text = "Bill-WiseLedgers"
                        myMs.lbl_Message.Text = "Bill-Wise Ledgers are converted to xml format"
                        myMs.ShowDialog()
                        exitStatus = True
                    Else
                        MessageBox.Show("Bill-Wise Ledgers are converted to xml format", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        exitStatus = True
                    End If

                Else
                    EndPrb()
                    MessageBox.Show("File already exists", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End If
            Else
                TallyPushData(strXml)
            End If
            ' Puts the sheet's & and " characters back after file output and after the push alike.
            undo_change_symbol()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
            ' A run started by PerformFunction leaves screen updating and alerts off; an
            ' interactive run turns them back on.
            If all Then
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Else
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End If

            Me.Close()
        Catch ex As Exception
            EndPrb()
            ' The catch path also restores the escaped cells, so a failure does not leave "&amp;"
            ' and "&quot;" in the sheet.
            undo_change_symbol()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
            If all Then
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Else
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End If

            Me.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Escapes &amp; and " in place in every cell of the used range, not only in columns A to D;
    ''' undo_change_symbol must run afterwards to put them back.
    ''' </summary>
    Protected Sub change_symbol()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select
        ' "&" must be replaced before the quote. Otherwise the "&" inside each new "&quot;" would
        ' become "&amp;quot;".
        Globals.ThisAddIn.Application.Selection.Replace(What:="&", Replacement:="&amp;", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="""", Replacement:="&quot;", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
    End Sub
    ''' <summary>
    ''' Reverses change_symbol in the opposite order. A cell that held the literal text &amp;quot;
    ''' became &amp;amp;quot;; removing &amp;quot; first leaves that text alone, and replacing
    ''' &amp;amp; then gives back &amp;quot;. Undoing &amp;amp; first would turn it into a bare "
    ''' instead.
    ''' </summary>
    Protected Sub undo_change_symbol()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select
        Globals.ThisAddIn.Application.Selection.Replace(What:="&quot;", Replacement:="""", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="&amp;", Replacement:="&", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
    End Sub
    ''' <summary>
    ''' Reorders the data rows using a temporary COUNTIF column and then removes that column. Errors
    ''' are swallowed, and the import then continues with the sheet as it stands.
    ''' </summary>
    Protected Sub SortDataInorder()
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.ActiveSheet.Select()
            Dim workSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Dim actcolumns As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            Dim actRows As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            ' The helper column goes just after the used columns, with the header "count".
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, actcolumns + 1).Value = "count"
            Globals.ThisAddIn.Application.ActiveSheet.Cells(2, actcolumns + 1).Select()
            ' Row 2's formula counts how many names from A3 down to the last row equal its own
            ' parent in B2. AutoFill shifts both ends of the range, so each row counts its parent
            ' among the rows below it; in a 10-row sheet, row 3 gets =COUNTIF(A4:A11,B3).
            Globals.ThisAddIn.Application.ActiveCell.Formula = "=COUNTIF(A3:A" & actRows & ",B2)"
            Globals.ThisAddIn.Application.ActiveSheet.Cells(2, actcolumns + 1).Select()
            ' Address returns a form like "$E$2"; splitting on "$" gives "", "E" and "2", so
            ' element 1 is the column letter.
            Dim columnalph As String = Split(Globals.ThisAddIn.Application.ActiveCell.Address(), "$")(1)
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range(columnalph & "2:" & columnalph & actRows))
            Globals.ThisAddIn.Application.ActiveSheet.Range(columnalph & "2:" & columnalph & actRows).Select()
            Dim sortPasses As Integer = 0
redo:
            ' Each sort moves rows and Excel recalculates the helper, so the values are read again
            ' after every pass through redo.
            Dim StrSort = Globals.ThisAddIn.Application.ActiveSheet.Range(columnalph & "2:" & columnalph & actRows).Value
            Dim newcol As New ArrayList()
            For Each val As Object In StrSort
                newcol.Add(val.ToString())
            Next
            ' Only the exact text "1" keeps this going; the sort repeats until no helper cell
            ' reads 1, for at most one pass per row.
            Do While newcol.Contains("1") And sortPasses < actRows
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(workSheetName).Sort.SortFields.Clear()
                ' Sorting ascending by the helper puts rows reading 1 below rows reading 0.
                ' Example: row 2 "Sales" has the parent "Income" and row 3 is "Income"; row 2
                ' reads 1 and row 3 reads 0, so one pass moves "Income" above "Sales".
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(workSheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range(columnalph & "2"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(workSheetName).Sort
                    ' The range starts at row 2 and runs across to the helper column, so the
                    ' header stays in place and whole rows move together.
                    .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & columnalph & actRows))
                    .Header = Excel.XlYesNoGuess.xlNo
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth
                    .SortMethod = Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With
                sortPasses = sortPasses + 1
                GoTo redo
            Loop
            ' The whole helper column is deleted, so the sheet is back to its original columns
            ' before the import reads it.
            Globals.ThisAddIn.Application.ActiveSheet.Range(columnalph & ":" & columnalph).Delete()
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Restores the Excel settings that the checks and the import may have turned off, then closes
    ''' the form.
    ''' </summary>
    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Me.Close()
    End Sub

    Private Sub btn_BrowseForFolder_Click(sender As Object, e As EventArgs) Handles btn_BrowseForFolder.Click
        ' If the dialog is cancelled, SelectedPath keeps whatever it held before, so the text box
        ' and savePAth keep that value.
        FolderBrowserDialog1.ShowDialog()
        txt_FolderPath.Text = FolderBrowserDialog1.SelectedPath
        savePAth = txt_FolderPath.Text
    End Sub

    ''' <summary>
    ''' Only shows the folder controls; rb_TAlly_CheckedChanged is what hides them.
    ''' </summary>
    Private Sub rb_XML_CheckedChanged(sender As Object, e As EventArgs) Handles rb_XML.CheckedChanged
        If rb_XML.Checked = True Then
            txt_FolderPath.Visible = True
            btn_BrowseForFolder.Visible = True
        End If
    End Sub

    Private Sub rb_TAlly_CheckedChanged(sender As Object, e As EventArgs) Handles rb_TAlly.CheckedChanged
        If rb_TAlly.Checked = True Then
            txt_FolderPath.Visible = False
            btn_BrowseForFolder.Visible = False
        End If
    End Sub

    Private Sub btn_Help_Click(sender As Object, e As EventArgs) Handles btn_Help.Click
        Try
            ' Opens the BillWise_Ledgers.html topic in gReHelpFile; any failure is ignored.
            Help.ShowHelp(Me, gReHelpFile, HelpNavigator.Topic, "BillWise_Ledgers.html")
        Catch Ex As Exception
        End Try
    End Sub
End Class
