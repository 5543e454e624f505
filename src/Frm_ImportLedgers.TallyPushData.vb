' Sends an XML payload by HTTP POST to a listener on port 9000 of this machine's first IPv4
' address, then turns the reply into per-action ledger counts. The reply goes down one of three
' paths. An exact "Unknown Request" reply stops early. A reply with no LINEERROR tag and no
' nonzero ERRORS count is a success. Anything else is an error. Both the success and error paths
' cut the DATA section out of the reply, load it into a DataSet, and walk the first table's rows,
' adding grid rows to dgv_StatsMasters and lines to a text summary. Every path that ends the
' method calls GlobalVariable1.EndPrb before its closing message, and the form fields exitStatus,
' exitStatusG, all and rb_Create steer or record the outcome.
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports System.Text
Imports System.Data.OleDb
Imports WINCER_GRD
Imports System.Net.Sockets
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Data.SqlClient


Partial Public Class Frm_ImportLedgers
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' XMLData is sent unchanged as the request body, encoded as UTF-8. All failures are reported
    ''' to the user through message boxes rather than thrown to the caller, so a caller can only
    ''' learn the outcome from exitStatus, exitStatusG and the grid.
    ''' </summary>
    Private Sub TallyPushData(XMLData As String)


        Dim request As WebRequest = Nothing
        Dim responseString As String = ""
        Dim postData As String = ""
        postData = XMLData
        Dim hostname As String = Nothing
        Dim IP4Address As String = Nothing
        Dim strPostData As String
        Dim arrbytPostData As Byte()

        Try
            ' The target host is found by resolving this machine's own host name and taking the
            ' first InterNetwork (IPv4) entry. If there is no IPv4 address, IP4Address stays
            ' Nothing and the URI is built with an empty host.
            hostname = Dns.GetHostName()
            Dim ipEntry As IPHostEntry = Dns.GetHostEntry(hostname)
            Dim addr As IPAddress() = ipEntry.AddressList
            IP4Address = addr.FirstOrDefault(Function(ip) ip.AddressFamily = Sockets.AddressFamily.InterNetwork)?.ToString()

            ' Any failure while resolving the name or creating the request lands in the catch
            ' below, which ends the method before any data is sent.
            request = WebRequest.Create("http://" & IP4Address & ":9000")
        Catch ex As Exception
            exitStatus = True
            GlobalVariable1.EndPrb()
            MessageBox.Show("Unable to connect to the tally server", "Ledgers", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        ' The DirectCast-style CType assumes an http URI, which is always the case here because
        ' the scheme is hard-coded.
        CType(request, HttpWebRequest).UserAgent = ".NET Framework Example Client"
        request.Method = "POST"
        strPostData = postData

        ' ContentLength is the UTF-8 byte count, not the character count. For example, a payload
        ' of "<A>é</A>" has 8 characters but 9 bytes, so ContentLength is 9.
        arrbytPostData = Encoding.UTF8.GetBytes(strPostData)
        request.ContentType = "application/strXml-www-form-urlencoded"
        request.ContentLength = arrbytPostData.Length

        Try
            ' The whole body is written and the request stream closed before GetResponse is
            ' called. If this step throws, or if GetResponse throws (it raises a WebException for
            ' an HTTP error status), the outer catch at the end reports a connection failure.
            Dim dataStream As Stream = request.GetRequestStream()
            dataStream.Write(arrbytPostData, 0, arrbytPostData.Length)

            dataStream.Close()

            Dim response As WebResponse = request.GetResponse()
            Dim responseDescription As String = DirectCast(response, HttpWebResponse).StatusDescription.ToString()
            dataStream = response.GetResponseStream()
            Dim reader As New StreamReader(dataStream)
            ' The full reply is read into memory as one string. Every later check works on this
            ' text.
            Dim responseFromServer As String = reader.ReadToEnd.ToString

            ' This is an exact string match that includes the trailing CRLF. A reply with the same
            ' words but different whitespace or line ending does not match and falls through to
            ' the parsing below. This path sets exitStatusG, not exitStatus.
            If responseFromServer = "<RESPONSE>Unknown Request, cannot be processed</RESPONSE>" & vbCrLf Then
                GlobalVariable1.EndPrb()
                exitStatusG = True
                MessageBox.Show("Unknown Request, cannot be processed.", "Ledgers", MessageBoxButtons.OK, MessageBoxIcon.Information)
                reader.Close()
                response.Close()
                Exit Sub
            End If
            Dim errFirstPosition As Integer = 0
            ' InStrRev returns the 1-based position of the last LINEERROR tag, or 0 when the tag
            ' is absent. Only the zero/non-zero result is used.
            errFirstPosition = InStrRev(responseFromServer, "<LINEERROR>")
            Dim lineErrors As String = Nothing
            Dim output As String = Nothing
            output = ""
            Dim LineDetails As New DataTable

            ' Working copy of the reply used for all tag searches and substring cuts below. For
            ' example, a reply containing "<ERRORS>12" matches the pattern on its first digit,
            ' while "<ERRORS>0" does not.
            Dim xmlStrng = responseFromServer
            ' Any ERRORS count above 0 sets this flag; a count of 0 leaves it False.
            Dim bisError As Boolean = System.Text.RegularExpressions.Regex.IsMatch(xmlStrng, "<ERRORS>[1-9]")

            Dim _Ind1 As Integer = 1
            Dim _Ind2 As Integer = 1
            Dim xmlResult As String = Nothing
            ' The success path requires both conditions: no LINEERROR tag anywhere, and no ERRORS
            ' count starting with a nonzero digit. Either one alone sends the reply to the error
            ' branch.
            If errFirstPosition = 0 And Not bisError Then
                Try
                    ' In create mode, only the text between the first <DATA> and the first </DATA>
                    ' is parsed. Otherwise the whole reply is loaded as XML.
                    If rb_Create.Checked Then
                        Dim s_Delimiter1 = "<DATA>"
                        Dim s_Delimiter2 = "</DATA>"

                        _Ind1 = xmlStrng.IndexOf("<DATA>")
                        _Ind2 = xmlStrng.IndexOf("</DATA>")

                        ' IndexOf is 0-based but Mid is 1-based, hence the +1. For example, with
                        ' "<X><DATA><R/></DATA>", _Ind1 is 3 and _Ind2 is 13, so Mid starts at
                        ' position 3+6+1=10 and takes 13-3-6=4 characters, giving "<R/>".
                        Dim sXMLResult = Mid(xmlStrng, _Ind1 + s_Delimiter1.Length + 1, _Ind2 - _Ind1 - s_Delimiter1.Length)

                        Dim ds_ResultSet As New DataSet
                        ds_ResultSet.ReadXml(New StringReader(sXMLResult))

                        ' Only the first table that ReadXml infers is used. If no table is
                        ' inferred, Tables(0) throws and the outer catch shows the tally.imp
                        ' message.
                        LineDetails = ds_ResultSet.Tables(0)
                    Else
                        Dim ds_ResultSet As New DataSet
                        ds_ResultSet.ReadXml(New StringReader(responseFromServer))

                        LineDetails = ds_ResultSet.Tables(0)
                    End If

                    ' A fresh grid row labelled Ledgers is added with no Action set, so the first
                    ' nonzero counter below can fill this row instead of adding another.
                    dgv_StatsMasters.Rows.Add()
                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Name") = "Ledgers"


                    ' Each DataRow is checked for five counters in a fixed order: Created,
                    ' Altered, Combined, Ignored and Deleted. Every counter whose text is not
                    ' exactly "0" is added to the summary and the grid. The column reads sit
                    ' outside the inner Try blocks, so a missing column aborts the whole parse
                    ' through the catch below.
                    For Each row As DataRow In LineDetails.Rows
                        ' This is a string comparison, so a value of "" or "00" counts as nonzero
                        ' and is reported. For example, Created="3" with all other counters "0"
                        ' produces the summary "Created :3" followed by CRLF and one grid row:
                        ' Ledgers / Created / 3.
                        If Not row("Created").ToString = "0" Then
                            output = output + "Created :" & row("Created").ToString & vbCrLf
                            Try
                                ' In VB, comparing a String with Nothing is true for an empty
                                ' string, so an empty Action cell on the last row is filled in
                                ' place. A filled cell makes the code add a new row. If reading
                                ' the cell throws, the catch adds a complete new row instead.
                                If dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action").ToString = Nothing Then
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action") = "Created"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Count") = row("Created").ToString
                                Else
                                    dgv_StatsMasters.Rows.Add()
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Name") = "Ledgers"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action") = "Created"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Count") = row("Created").ToString
                                End If
                            Catch ex As Exception
                                dgv_StatsMasters.Rows.Add()
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Name") = "Ledgers"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action") = "Created"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Count") = row("Created").ToString
                            End Try
                        End If

                        ' Same pattern as Created. For example, with Created="2" and Altered="1",
                        ' Created fills the blank row, and because that row now has an Action,
                        ' Altered goes on a new row: Ledgers / Altered / 1.
                        If Not row("Altered").ToString = "0" Then
                            output = output + "Altered :" & row("Altered").ToString & vbCrLf
                            Try
                                If dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action").ToString = Nothing Then
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action") = "Altered"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Count") = row("Altered").ToString
                                Else
                                    dgv_StatsMasters.Rows.Add()
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Name") = "Ledgers"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action") = "Altered"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Count") = row("Altered").ToString
                                End If
                            Catch ex As Exception
                                dgv_StatsMasters.Rows.Add()
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Name") = "Ledgers"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action") = "Altered"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Count") = row("Altered").ToString
                            End Try
                        End If

                        ' Same fill-or-append rule as the counters above, applied to Combined.
                        If Not row("Combined").ToString = "0" Then
                            output = output + "Combined :" & row("Combined").ToString & vbCrLf
                            Try
                                If dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action").ToString = Nothing Then
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action") = "Combined"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Count") = row("Combined").ToString
                                Else
                                    dgv_StatsMasters.Rows.Add()
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Name") = "Ledgers"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action") = "Combined"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Count") = row("Combined").ToString
                                End If
                            Catch ex As Exception
                                dgv_StatsMasters.Rows.Add()
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Name") = "Ledgers"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action") = "Combined"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Count") = row("Combined").ToString
                            End Try
                        End If

                        ' Same fill-or-append rule, applied to Ignored.
                        If Not row("Ignored").ToString = "0" Then
                            output = output + "Ignored :" & row("Ignored").ToString & vbCrLf
                            Try
                                If dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action").ToString = Nothing Then
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action") = "Ignored"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Count") = row("Ignored").ToString
                                Else
                                    dgv_StatsMasters.Rows.Add()
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Name") = "Ledgers"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action") = "Ignored"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Count") = row("Ignored").ToString
                                End If
                            Catch ex As Exception
                                dgv_StatsMasters.Rows.Add()
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Name") = "Ledgers"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action") = "Ignored"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Count") = row("Ignored").ToString
                            End Try
                        End If

                        ' Same fill-or-append rule, applied to Deleted. It is the last counter
                        ' checked for each DataRow.
                        If Not row("Deleted").ToString = "0" Then
                            output = output + "Deleted :" & row("Deleted").ToString & vbCrLf
                            Try
                                If dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action").ToString = Nothing Then
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action") = "Deleted"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Count") = row("Deleted").ToString
                                Else
                                    dgv_StatsMasters.Rows.Add()
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Name") = "Ledgers"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action") = "Deleted"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Count") = row("Deleted").ToString
                                End If
                            Catch ex As Exception
                                dgv_StatsMasters.Rows.Add()
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Name") = "Ledgers"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action") = "Deleted"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Count") = row("Deleted").ToString
                            End Try
                        End If

                    Next
                Catch ex As Exception
                    ' A parse failure on the success path closes the reader and response and
                    ' leaves the method. It does not change exitStatus, and any grid rows already
                    ' added stay in place.
                    GlobalVariable1.EndPrb()
                    MessageBox.Show("Please check tally.imp file for details", "Ledgers", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    reader.Close()
                    response.Close()
                    Exit Sub
                End Try
                ' Normal cleanup for the success path. The stream, reader and response are closed
                ' before any focus changes or dialogs.
                reader.Close()
                dataStream.Close()
                response.Close()
                arrbytPostData = Nothing
                responseDescription = Nothing
                responseFromServer = Nothing
                responseDescription = Nothing
                dataStream = Nothing
                GlobalVariable1.EndPrb()
                Try
                    ' This tries to bring a window titled "Microsoft excel" to the front.
                    ' AppActivate throws when no such window exists, and that error is ignored on
                    ' purpose.
                    AppActivate("Microsoft excel")
                Catch ex As Exception
                End Try
                Try
                    ' TopMost is then set so this form ends up above the window just activated,
                    ' which makes the summary dialog appear in front.
                    Me.TopMost = True
                    Me.Activate()
                Catch ex As Exception
                End Try
                ' The all flag selects the custom Frm_MessageBox dialog over a standard
                ' MessageBox. If every counter was "0", output is empty and the dialog shows no
                ' text.
                If all Then
                    Dim msg As New Frm_MessageBox
                    msg.Text = "Ledgers"
                    msg.lbl_Message.Text = output
                    msg.ShowDialog()
                Else
                    MessageBox.Show(output, "Ledgers", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If
            Else
                ' The error path cuts from after the first <DATA> up to the first <DESC>, rather
                ' than up to </DATA>. The cut text is then wrapped in new DATA tags so it loads as
                ' one XML element.
                Try
                    Dim vrError As String
                    Dim dialog_1 As String = Nothing
                    Dim s_Delimiter1 = "<DATA>"
                    Dim s_Delimiter2 = "<DESC>"

                    _Ind1 = xmlStrng.IndexOf("<DATA>")
                    _Ind2 = xmlStrng.IndexOf("<DESC>")

                    ' Same 1-based offset arithmetic as the success path. If <DESC> is missing,
                    ' _Ind2 is -1, so the length is negative and Mid throws, which sends control
                    ' to the catch below.
                    Dim sXMLResult = Mid(xmlStrng, _Ind1 + s_Delimiter1.Length + 1, _Ind2 - _Ind1 - s_Delimiter1.Length)
                    Dim sXML = "<DATA>" & vbCrLf & sXMLResult & vbCrLf & "</DATA>"
                    Dim ds_RstSet As New DataSet

                    ds_RstSet.ReadXml(New StringReader(sXML))

                    ' As on the success path, only the first inferred table is walked.
                    LineDetails = ds_RstSet.Tables(0)


                    ' Adds one blank Ledgers row for the first nonzero counter to fill, exactly as
                    ' on the success path.
                    dgv_StatsMasters.Rows.Add()
                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Name") = "Ledgers"

                    For Each row As DataRow In LineDetails.Rows
                        ' The counter handling repeats the success path rule by rule, so any
                        ' change to the grid layout must be made in both places.
                        If Not row("Created").ToString = "0" Then
                            output = output + "Created :" & row("Created").ToString & vbCrLf
                            Try
                                If dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action").ToString = Nothing Then
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action") = "Created"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Count") = row("Created").ToString
                                Else
                                    dgv_StatsMasters.Rows.Add()
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Name") = "Ledgers"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action") = "Created"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Count") = row("Created").ToString
                                End If
                            Catch ex As Exception
                                dgv_StatsMasters.Rows.Add()
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Name") = "Ledgers"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action") = "Created"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Count") = row("Created").ToString
                            End Try
                        End If

                        ' Altered: fill the blank Action cell or add a new Ledgers row.
                        If Not row("Altered").ToString = "0" Then
                            output = output + "Altered :" & row("Altered").ToString & vbCrLf
                            Try
                                If dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action").ToString = Nothing Then
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action") = "Altered"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Count") = row("Altered").ToString
                                Else
                                    dgv_StatsMasters.Rows.Add()
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Name") = "Ledgers"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action") = "Altered"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Count") = row("Altered").ToString
                                End If
                            Catch ex As Exception
                                dgv_StatsMasters.Rows.Add()
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Name") = "Ledgers"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action") = "Altered"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Count") = row("Altered").ToString
                            End Try
                        End If

                        ' Combined: fill the blank Action cell or add a new Ledgers row.
                        If Not row("Combined").ToString = "0" Then
                            output = output + "Combined :" & row("Combined").ToString & vbCrLf
                            Try
                                If dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action").ToString = Nothing Then
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action") = "Combined"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Count") = row("Combined").ToString
                                Else
                                    dgv_StatsMasters.Rows.Add()
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Name") = "Ledgers"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action") = "Combined"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Count") = row("Combined").ToString
                                End If
                            Catch ex As Exception
                                dgv_StatsMasters.Rows.Add()
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Name") = "Ledgers"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action") = "Combined"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Count") = row("Combined").ToString
                            End Try
                        End If

                        ' Ignored: fill the blank Action cell or add a new Ledgers row.
                        If Not row("Ignored").ToString = "0" Then
                            output = output + "Ignored :" & row("Ignored").ToString & vbCrLf
                            Try
                                If dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action").ToString = Nothing Then
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action") = "Ignored"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Count") = row("Ignored").ToString
                                Else
                                    dgv_StatsMasters.Rows.Add()
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Name") = "Ledgers"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action") = "Ignored"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Count") = row("Ignored").ToString
                                End If
                            Catch ex As Exception
                                dgv_StatsMasters.Rows.Add()
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Name") = "Ledgers"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action") = "Ignored"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Count") = row("Ignored").ToString
                            End Try
                        End If

                        ' Deleted: fill the blank Action cell or add a new Ledgers row.
                        If Not row("Deleted").ToString = "0" Then
                            output = output + "Deleted :" & row("Deleted").ToString & vbCrLf
                            Try
                                If dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action").ToString = Nothing Then
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action") = "Deleted"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Count") = row("Deleted").ToString
                                Else
                                    dgv_StatsMasters.Rows.Add()
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Name") = "Ledgers"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action") = "Deleted"
                                    dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Count") = row("Deleted").ToString
                                End If
                            Catch ex As Exception
                                dgv_StatsMasters.Rows.Add()
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Name") = "Ledgers"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Action") = "Deleted"
                                dgv_StatsMasters.Rows(dgv_StatsMasters.Rows.Count - 1).Item("Count") = row("Deleted").ToString
                            End Try
                        End If

                        ' Only the error path reads LINEERROR. A table without that column makes
                        ' this line throw, even when the branch was entered only because of a
                        ' nonzero ERRORS count.
                        If Not row("LINEERROR").ToString = "" Then
                            output = output + "Error :" & row("LINEERROR").ToString & vbCrLf
                        End If
                    Next

                Catch ex As Exception
                    ' This catch does not exit the method. The cleanup and the final "Failed to
                    ' POST!" message still run, so the user sees two messages, and output holds
                    ' whatever counters were collected before the failure.
                    GlobalVariable1.EndPrb()
                    exitStatus = True
                    MessageBox.Show("Please check tally.imp for details.", "Ledgers", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try

                ' Error-path cleanup runs whether or not parsing succeeded. exitStatus is always
                ' set here, so any caller checking it sees the error outcome.
                reader.Close()
                response.Close()
                exitStatus = True
                GlobalVariable1.EndPrb()
                Try
                    ' The same focus handling as the success path: try to activate the spreadsheet
                    ' window, ignore any failure, then raise this form.
                    AppActivate("Microsoft excel")
                Catch ex As Exception
                End Try
                Try
                    Me.TopMost = True
                    Me.Activate()
                Catch ex As Exception
                End Try
                ' The summary text is added after a fixed prefix. It may include counters and
                ' per-line error text from the parsed table.
                MessageBox.Show("Failed to POST! ," & output, "Ledgers", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            ' This catches any exception not handled above, including network and HTTP errors from
            ' sending or reading. It reports them all as a connection failure.
            exitStatus = True
            GlobalVariable1.EndPrb()
            MessageBox.Show("Unable to connect to the tally server", "Ledgers", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try
    End Sub

End Class
