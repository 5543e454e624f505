Imports System.Data.OleDb
Imports System.IO
Imports System.Reflection
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools

Imports System.Drawing.Printing
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Xml.XPath
Imports WINCER_PF

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each checked ledger, asks the accounting software for that ledger's vouchers over the
    ''' financial year and adds one grid row per ledger entry. It then copies the grid into a new
    ''' "Vch_" sheet after the active one and formats it. A connection error stops it before any
    ''' sheet is added; a ledger with an empty response is skipped.
    ''' </summary>
    Private Sub VouchersInLedgers_Advances4Suppliers()
        ' The same processThread display carries all status text for the run. Each ledger later
        ' replaces this message with one that names that ledger, so this text shows only until the
        ' first reply arrives.
        processThread.Show("Extracting the Results...Please wait...")
        ' Screen updates and alerts stay off for the whole run. They are switched back on only on
        ' the error paths below.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        DGV_ForLS2.Rows.Clear()

        ' Rows.Add below needs an unbound grid, because DataGridView refuses to add rows while
        ' DataSource is set. Rows from every checked ledger then accumulate; the grid is cleared
        ' only here.
        DGV_ForLS2.DataSource = Nothing

        Try
            ' StartProgressBar1 is called once, before the ledger loop. EndProgressBar is called
            ' after every ledger's request, for a skipped ledger, before the sheet is added and
            ' again at the end. Ledgers after the first therefore run with no fresh
            ' StartProgressBar1 call.
            StartProgressBar1()



            ' Declared outside the ledger loop, so it outlives each pass. It is set to Nothing
            ' just before every request, so one ledger's reply cannot carry over into the next
            ' ledger's parse.
            Dim ResponseString As String = Nothing

            RequestXML = Nothing

            ' CheckedItems is walked in the order the items appear in the list. With nothing
            ' checked, the loop body never runs, the grid stays empty and the run ends with the
            ' "No Records Found" sheet.
            For Each item In Chk_SelectLedger.CheckedItems

                ' Ledger is a form field, overwritten for each item and then escaped in place
                ' below. The raw text stays available as item.ToString, which the fix-up after the
                ' request uses to find and restore the name in the reply.
                Ledger = item.ToString

                ' Each check below runs in turn, so every listed character found is changed. Each
                ' accented letter becomes its decimal character reference; "Â" is code point 194,
                ' so it becomes "&#194;".
                If Ledger.Contains("&") Then
                    ' Order matters here. If "&" were escaped after the "<" or accented-letter
                    ' steps, the "&" those steps insert would be escaped a second time, turning
                    ' "&lt;" into "&amp;lt;". In the order used, "A & B<C" becomes "A &amp;
                    ' B&lt;C".
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try
                End If
                ' Double quotes are dropped rather than escaped. The name is later placed between
                ' literal double quotes inside CHILDOF, and removing quotes keeps that quoted
                ' value from ending early. A list item written Ab"c is therefore sent as Abc, so
                ' the request names a slightly different string than the list shows.
                If Ledger.Contains("""") Then
                    Try
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception

                    End Try
                End If
                ' A bare "<" would open a tag inside CHILDOF and make the request malformed, so it
                ' becomes "&lt;". ">" is left as it is, which XML allows in text content.
                If Ledger.Contains("<") Then
                    Try
                        Ledger = Ledger.Replace("<", "&lt;")
                    Catch ex As Exception

                    End Try
                End If
                ' Only the letters listed in these checks become references; any other non-ASCII
                ' letter is sent unchanged. Each reference produced here is searched for again in
                ' the ElseIf chain after the request. A letter added to or removed from this list
                ' needs the matching branch there as well, or its name will not be restored in the
                ' reply.
                If Ledger.Contains("Â") Then
                    Try
                        Ledger = Ledger.Replace("Â", "&#194;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ĉ") Then
                    Try
                        Ledger = Ledger.Replace("Ĉ", "&#264;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ê") Then
                    Try
                        Ledger = Ledger.Replace("Ê", "&#202;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ĝ") Then
                    Try
                        Ledger = Ledger.Replace("Ĝ", "&#284;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ĥ") Then
                    Try
                        Ledger = Ledger.Replace("Ĥ", "&#292;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Î") Then
                    Try
                        Ledger = Ledger.Replace("Î", "&#206;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ĵ") Then
                    Try
                        Ledger = Ledger.Replace("Ĵ", "&#308;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ô") Then
                    Try
                        Ledger = Ledger.Replace("Ô", "&#212;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ŝ") Then
                    Try
                        Ledger = Ledger.Replace("Ŝ", "&#348;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Û") Then
                    Try
                        Ledger = Ledger.Replace("Û", "&#219;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ŵ") Then
                    Try
                        Ledger = Ledger.Replace("Ŵ", "&#372;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ŷ") Then
                    Try
                        Ledger = Ledger.Replace("Ŷ", "&#374;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ẑ") Then
                    Try
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception

                    End Try
                End If
                ' The lower-case forms repeat the same step. Each test looks only for its own
                ' letter, so a name holding both "Ô" and "ô" gets both references, whatever their
                ' order in this list.
                If Ledger.Contains("â") Then
                    Try
                        Ledger = Ledger.Replace("â", "&#226;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĉ") Then
                    Try
                        Ledger = Ledger.Replace("ĉ", "&#265;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ê") Then
                    Try
                        Ledger = Ledger.Replace("ê", "&#234;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĝ") Then
                    Try
                        Ledger = Ledger.Replace("ĝ", "&#285;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĥ") Then
                    Try
                        Ledger = Ledger.Replace("ĥ", "&#293;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("î") Then
                    Try
                        Ledger = Ledger.Replace("î", "&#238;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĵ") Then
                    Try
                        Ledger = Ledger.Replace("ĵ", "&#309;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ô") Then
                    Try
                        Ledger = Ledger.Replace("ô", "&#244;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ŝ") Then
                    Try
                        Ledger = Ledger.Replace("ŝ", "&#349;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("û") Then
                    Try
                        Ledger = Ledger.Replace("û", "&#251;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ŵ") Then
                    Try
                        Ledger = Ledger.Replace("ŵ", "&#373;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ŷ") Then
                    Try
                        Ledger = Ledger.Replace("ŷ", "&#375;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ẑ") Then
                    Try
                        Ledger = Ledger.Replace("ẑ", "&#7825;")
                    Catch ex As Exception

                    End Try
                Else
                    Ledger = Ledger
                End If

                Try
                    ' Both branches build the same request. If neither button is checked,
                    ' RequestXML keeps its old value: Nothing for the first ledger, and the
                    ' previous ledger's request after that.
                    If Rb_TallyGateway.Checked = True Then
                        ' The window runs from 1 April of gReMinVal to 31 March of gReMaxVal,
                        ' written day/month/year inside literal double quotes. The CHILDOF value
                        ' likewise carries the escaped name between literal double quotes.
                        RequestXML = "<ENVELOPE>" &
                    "<HEADER>" &
                    "<VERSION>1</VERSION>" &
                    "<TALLYREQUEST>Export</TALLYREQUEST>" &
                    "<TYPE>Collection</TYPE>" &
                    "<ID>Vouchers of Party</ID>" &
                    "</HEADER>" &
                    "<BODY>" &
                    "<DESC>" &
                    "<STATICVARIABLES>" &
                    "<EXPLODEFLAG>Yes</EXPLODEFLAG>" &
                    "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                                     "<SVFROMDATE TYPE=""Date"">""01/04/" & gReMinVal & """</SVFROMDATE>" &
                                     "<SVTODATE TYPE=""Date"">""31/03/" & gReMaxVal & """</SVTODATE>" &
                    "</STATICVARIABLES>" &
                    "<TDL>" &
                    "<TDLMESSAGE>" &
                    "<COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" &
                    "<TYPE>VOUCHERS:LEDGER</TYPE>" &
                    "<CHILDOF>""" & Ledger & """</CHILDOF>" &
                    "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" &
                    "</COLLECTION>" &
                    "</TDLMESSAGE>" &
                    "</TDL>" &
                    "</DESC>" &
                    "</BODY>" &
                "</ENVELOPE>"
                    ElseIf Rb_Custom.Checked = True Then
                        RequestXML = "<ENVELOPE>" &
                    "<HEADER>" &
                    "<VERSION>1</VERSION>" &
                    "<TALLYREQUEST>Export</TALLYREQUEST>" &
                    "<TYPE>Collection</TYPE>" &
                    "<ID>Vouchers of Party</ID>" &
                    "</HEADER>" &
                    "<BODY>" &
                    "<DESC>" &
                    "<STATICVARIABLES>" &
                    "<EXPLODEFLAG>Yes</EXPLODEFLAG>" &
                    "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                                   "<SVFROMDATE TYPE=""Date"">""01/04/" & gReMinVal & """</SVFROMDATE>" &
                                   "<SVTODATE TYPE=""Date"">""31/03/" & gReMaxVal & """</SVTODATE>" &
                    "</STATICVARIABLES>" &
                    "<TDL>" &
                    "<TDLMESSAGE>" &
                    "<COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" &
                    "<TYPE>VOUCHERS:LEDGER</TYPE>" &
                    "<CHILDOF>""" & Ledger & """</CHILDOF>" &
                    "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" &
                    "</COLLECTION>" &
                    "</TDLMESSAGE>" &
                    "</TDL>" &
                    "</DESC>" &
                    "</BODY>" &
                "</ENVELOPE>"
                    End If


                    ResponseString = Nothing
                    ' Response_TallyRequest takes no argument; RequestXML, assigned just above, is
                    ' the only request text built in this method. If the call throws, control
                    ' jumps to this Try's handler, which ends the whole method instead of moving
                    ' on to the next ledger.
                    ResponseString = Response_TallyRequest()

                    Try
                        ' Only one branch of this chain runs, chosen by the first listed reference
                        ' found in the escaped name, in the same order as the escaping list. A
                        ' name holding two different listed letters is handled only by the branch
                        ' of whichever comes first in the chain.
                        If Ledger.Contains("&#194;") Then
                            Try
                                ' The search text is the raw list name with this letter turned
                                ' into "?", and every copy of it in the reply is swapped back for
                                ' the raw name. For a ledger "Âme", each "?me" in the reply
                                ' becomes "Âme". Every branch below does the same with its own
                                ' letter.
                                ResponseString = ResponseString.Replace(item.ToString.Replace("Â", "?"), item.ToString)
                            Catch ex As Exception

                            End Try

                            Try
                                ResponseString = ResponseString.Replace("�", "Â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                ResponseString = ResponseString.Replace(item.ToString.Replace("Ĉ", "?"), item.ToString)
                            Catch ex As Exception

                            End Try

                            Try
                                ResponseString = ResponseString.Replace("�", "Ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                ResponseString = ResponseString.Replace(item.ToString.Replace("Ê", "?"), item.ToString)
                            Catch ex As Exception

                            End Try

                            Try
                                ResponseString = ResponseString.Replace("�", "Ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                ResponseString = ResponseString.Replace(item.ToString.Replace("Ĝ", "?"), item.ToString)
                            Catch ex As Exception

                            End Try

                            Try
                                ResponseString = ResponseString.Replace("�", "Ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                ResponseString = ResponseString.Replace(item.ToString.Replace("Ĥ", "?"), item.ToString)
                            Catch ex As Exception

                            End Try

                            Try
                                ResponseString = ResponseString.Replace("�", "Ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                ResponseString = ResponseString.Replace(item.ToString.Replace("Î", "?"), item.ToString)
                            Catch ex As Exception

                            End Try

                            Try
                                ResponseString = ResponseString.Replace("�", "Î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                ResponseString = ResponseString.Replace(item.ToString.Replace("Ĵ", "?"), item.ToString)
                            Catch ex As Exception

                            End Try

                            Try
                                ResponseString = ResponseString.Replace("�", "Ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                ResponseString = ResponseString.Replace(item.ToString.Replace("Ô", "?"), item.ToString)
                            Catch ex As Exception

                            End Try

                            Try
                                ResponseString = ResponseString.Replace("�", "Ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                ResponseString = ResponseString.Replace(item.ToString.Replace("Ŝ", "?"), item.ToString)
                            Catch ex As Exception

                            End Try

                            Try
                                ResponseString = ResponseString.Replace("�", "Ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                ResponseString = ResponseString.Replace(item.ToString.Replace("Û", "?"), item.ToString)
                            Catch ex As Exception

                            End Try

                            Try
                                ResponseString = ResponseString.Replace("�", "Û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                ResponseString = ResponseString.Replace(item.ToString.Replace("Ŵ", "?"), item.ToString)
                            Catch ex As Exception

                            End Try

                            Try
                                ResponseString = ResponseString.Replace("�", "Ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                ResponseString = ResponseString.Replace(item.ToString.Replace("Ŷ", "?"), item.ToString)
                            Catch ex As Exception

                            End Try

                            Try
                                ResponseString = ResponseString.Replace("�", "Ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                ResponseString = ResponseString.Replace(item.ToString.Replace("Ẑ", "?"), item.ToString)
                            Catch ex As Exception

                            End Try

                            Try
                                ResponseString = ResponseString.Replace("�", "Ẑ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                ResponseString = ResponseString.Replace(item.ToString.Replace("â", "?"), item.ToString)
                            Catch ex As Exception

                            End Try

                            Try
                                ResponseString = ResponseString.Replace("�", "â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                ResponseString = ResponseString.Replace(item.ToString.Replace("ĉ", "?"), item.ToString)
                            Catch ex As Exception

                            End Try

                            Try
                                ResponseString = ResponseString.Replace("�", "ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                ResponseString = ResponseString.Replace(item.ToString.Replace("ê", "?"), item.ToString)
                            Catch ex As Exception

                            End Try

                            Try
                                ResponseString = ResponseString.Replace("�", "ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                ResponseString = ResponseString.Replace(item.ToString.Replace("ĝ", "?"), item.ToString)
                            Catch ex As Exception

                            End Try

                            Try
                                ResponseString = ResponseString.Replace("�", "ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                ResponseString = ResponseString.Replace(item.ToString.Replace("ĥ", "?"), item.ToString)
                            Catch ex As Exception

                            End Try

                            Try
                                ResponseString = ResponseString.Replace("�", "ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                ResponseString = ResponseString.Replace(item.ToString.Replace("î", "?"), item.ToString)
                            Catch ex As Exception

                            End Try

                            Try
                                ResponseString = ResponseString.Replace("�", "î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                ResponseString = ResponseString.Replace(item.ToString.Replace("ĵ", "?"), item.ToString)
                            Catch ex As Exception

                            End Try

                            Try
                                ResponseString = ResponseString.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                ResponseString = ResponseString.Replace(item.ToString.Replace("ô", "?"), item.ToString)
                            Catch ex As Exception

                            End Try

                            Try
                                ResponseString = ResponseString.Replace("�", "ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                ResponseString = ResponseString.Replace(item.ToString.Replace("ŝ", "?"), item.ToString)
                            Catch ex As Exception

                            End Try

                            Try
                                ResponseString = ResponseString.Replace("�", "ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                ResponseString = ResponseString.Replace(item.ToString.Replace("û", "?"), item.ToString)
                            Catch ex As Exception

                            End Try

                            Try
                                ResponseString = ResponseString.Replace("�", "û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                ResponseString = ResponseString.Replace(item.ToString.Replace("ŵ", "?"), item.ToString)
                            Catch ex As Exception

                            End Try

                            Try
                                ResponseString = ResponseString.Replace("�", "ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                ResponseString = ResponseString.Replace(item.ToString.Replace("ŷ", "?"), item.ToString)
                            Catch ex As Exception

                            End Try

                            Try
                                ResponseString = ResponseString.Replace("�", "ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                ResponseString = ResponseString.Replace(item.ToString.Replace("ẑ", "?"), item.ToString)
                            Catch ex As Exception

                            End Try

                            Try
                                ResponseString = ResponseString.Replace("�", "ẑ")
                            Catch ex As Exception

                            End Try
                        Else
                            ' With no listed letter in the name, the only change is to strip "?"
                            ' characters from the very start of the reply, so "??<ENVELOPE>"
                            ' becomes "<ENVELOPE>"; a "?" anywhere later stays. If the reply is
                            ' Nothing, TrimStart throws, and the enclosing handler leaves it
                            ' Nothing for the empty check below.
                            ResponseString = ResponseString.TrimStart("?"c)
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        ' ResponseString is a local of this method and HttpReplace takes no
                        ' argument, so this call cannot change the reply text. Whatever it affects
                        ' lies outside this method. A failure in it is ignored and is not treated
                        ' as a connection error.
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    ' Any exception from building the request or from Response_TallyRequest lands
                    ' here. Rows added by earlier ledgers stay in the grid, but the method returns
                    ' before any sheet is created, so they are never written out.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Only ScreenUpdating is switched back on here; DisplayAlerts keeps the False
                    ' set at the start of the run.
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

                Try
                    ' HttpReplace is called a second time, outside the request's handler. Its
                    ' errors are swallowed here as well, so it can never end the run or skip the
                    ' ledger.
                    HttpReplace()
                Catch ex As Exception

                End Try

                ' The bar is ended for each ledger before its reply is parsed, while processThread
                ' gets the ledger's own status text on the next line.
                EndProgressBar()
                ' The message shows the escaped name, so "A & B" appears as "A &amp; B".
                processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                ' In VB a String compared with Nothing is also equal when it is "". A ledger with
                ' an empty or missing response is skipped and the next ledger is requested.
                If ResponseString = Nothing Then
                    EndProgressBar()
                    Continue For
                End If

                Try
                    ' pattern holds the reply text being cleaned, not an expression. The
                    ' expression is the fixed one built on the next line.
                    Dim pattern As String = ResponseString
                    ' Encoded CR/LF and &quot; are removed from the raw text before parsing. As a
                    ' result, narrations come out on one line and lose their double quotes.
                    Dim rgx As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    ' Each match is replaced with nothing, not with a space, so
                    ' "Paid&#13;&#10;cash" becomes "Paidcash". The cleaned text replaces
                    ' ResponseString only if this succeeds; otherwise the uncleaned reply goes on
                    ' to be parsed.
                    Dim result As String = rgx.Replace(pattern, "")

                    ResponseString = result
                Catch ex As Exception

                End Try

                Try
                    ' XML 1.0 does not allow the control character U+0005, so XmlDocument.Load
                    ' would reject a response that still holds one. A space keeps neighbouring
                    ' words apart.
                    ResponseString = ResponseString.Replace(ChrW(5), " ")
                Catch ex As Exception

                End Try

                Try
                    ' A new document is created for each ledger, so nodes from one reply never mix
                    ' with those of another.
                    Dim xmlDoc As XmlDocument = New XmlDocument()
                    ' If the cleaned string still fails to parse, GetNewXMLFile is given the
                    ' string and the document is read from test_Db.XML under pfFolderPath instead.
                    ' If that load throws as well, the handler around this block swallows it and
                    ' this ledger adds no rows. The file is deleted further down only when the
                    ' grid has rows.
                    Try
                        ' Loading through a StringReader parses the string in memory, so the reply
                        ' is written to disk only when this parse fails and the fallback below
                        ' runs.
                        xmlDoc.Load(New StringReader(ResponseString))
                    Catch ex As Exception
                        Call GetNewXMLFile(ResponseString)
                        xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    ' An absolute path, so only VOUCHER elements directly under
                    ' ENVELOPE/BODY/DATA/COLLECTION are read.
                    Dim GroupList As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    ' With no matching VOUCHER, the loop adds nothing for this ledger. An
                    ' exception that escapes the handlers inside it leaves this ledger's remaining
                    ' vouchers unread, and control moves on to the next ledger.
                    For Each Group As XmlNode In GroupList


                        ' dt, vt, vno and cno start empty, so a missing node leaves a blank cell.
                        ' vna and vdate start as Nothing, so a voucher with no DATE gets an empty
                        ' date cell. ISOPTIONAL_STATUS defaults to "NO", so the number is left as
                        ' it is unless the flag reads Yes.
                        Dim dt As String = ""
                        Dim vt As String = ""
                        Dim vno As String = ""
                        Dim cno As String = ""
                        Dim vna As String = Nothing
                        Dim vdate As String = Nothing
                        Dim ISOPTIONAL_STATUS As String = "NO"

                        ' Reset per voucher. Each entry read appends its ledger name and " , ", so
                        ' entries A and B leave "A , B , " and a count of 2.
                        LedgerNameContainsGST = Nothing
                        LedgerNameContainsGST_Count = 0

                        ' These reads share one handler. A missing DATE leaves type, number and
                        ' the optional flag blank too, and a missing VOUCHERNUMBER leaves the
                        ' optional flag unread.
                        Try
                            ' SelectSingleNode returns Nothing when the child is missing, and
                            ' reading InnerText from Nothing throws a NullReferenceException. That
                            ' exception, not an explicit check, is how a missing field is detected
                            ' in every read in this voucher loop.
                            dt = Group.SelectSingleNode("DATE").InnerText
                            vt = Group.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            Try
                                ' Continue For skips the voucher before any row is added, so
                                ' Attendance vouchers never reach the grid.
                                If vt = "Attendance" Then
                                    Continue For
                                End If
                            Catch ex As Exception

                            End Try
                            vno = Group.SelectSingleNode("VOUCHERNUMBER").InnerText

                            ISOPTIONAL_STATUS = Group.SelectSingleNode("ISOPTIONAL").InnerText
                            ' The test ignores case; number "12" becomes "(Optional) 12".
                            If LCase(ISOPTIONAL_STATUS) = LCase("Yes") Then
                                vno = "(Optional) " + vno
                            End If
                        Catch ex As Exception

                        End Try
                        Try
                            ' A missing PARTYNAME leaves cno empty, so column 6 is blank on every
                            ' row of this voucher.
                            cno = Group.SelectSingleNode("PARTYNAME").InnerText
                        Catch ex As Exception

                        End Try
                        Try
                            ' Without a NARRATION node, vna stays Nothing and column 7 of the
                            ' voucher's first row is left empty.
                            vna = Group.SelectSingleNode("NARRATION").InnerText
                            vna = vna.Replace("&#13;&#10;", "")
                        Catch ex As Exception

                        End Try
                        Try
                            ' DATE is read as yyyymmdd: characters 0-3 are the year, 4-5 the month
                            ' and 6-7 the day. vdate always ends as day, month name from
                            ' getMonthName, and year; CDate only decides which branch builds it. A
                            ' DATE shorter than eight characters makes the handler's own Substring
                            ' throw too. That leaves this ledger's voucher loop, so this voucher
                            ' and the rest of the ledger's vouchers add no rows.
                            If dt IsNot Nothing AndAlso dt <> "" Then
                                vdate = CType(CDate(dt.Substring(6, 2) & "/" & dt.Substring(4, 2) & "/" & dt.Substring(0, 4)), String)
                                ' For dt "20230415" the cell reads "15", then the month name
                                ' getMonthName returns for "04", then "2023", with single spaces
                                ' between them. The day keeps its leading zero, so the 5th shows
                                ' as "05".
                                vdate = dt.Substring(6, 2) & " " & getMonthName(dt.Substring(4, 2)) & " " & dt.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' The handler builds the same text without the CDate step, so a DATE
                            ' that CDate cannot parse but that has at least eight characters still
                            ' gets a date cell. A Substring failure here is not caught locally.
                            vdate = dt.Substring(6, 2) & " " & getMonthName(dt.Substring(4, 2)) & " " & dt.Substring(0, 4)
                        End Try

                        Try
                            DGV_ForLS2.Refresh()
                            ' ColumnCount is set before every Rows.Add so the eight cells exist: 0
                            ' date, 1 ledger, 2 type, 3 number, 4 debit, 5 credit, 6 party, 7
                            ' narration.
                            DGV_ForLS2.ColumnCount = 8
                        Catch ex As Exception

                        End Try


                        ' Every cell write that follows addresses the last row through RowCount -
                        ' 1, so it must come straight after this Add. Adding another row in
                        ' between would send the values to that row instead.
                        DGV_ForLS2.Rows.Add()
                        ' Columns 1, 4 and 5 (ledger, debit and credit) are not set here. The
                        ' first entry read from the lists below fills them on this same row.
                        DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(0).Value = vdate
                        DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(2).Value = vt
                        DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(3).Value = vno
                        DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(6).Value = cno
                        ' Narration is written only on a voucher's first row; the extra rows added
                        ' per entry leave column 7 empty.
                        DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(7).Value = vna
                        '///////////////////////  LEDGERNAME ////////////////////////
                        Dim FileList1 As XmlNodeList = Group.SelectNodes("LEDGERENTRIES.LIST")

                        ' intc counts entries across all three lists of one voucher and is never
                        ' reset between them. Only the very first entry fills the row added above.
                        ' Every later entry, from any list, adds its own row repeating date, type,
                        ' number and party. A voucher with one ledger entry and two allocations
                        ' gives three rows. A voucher with no entries keeps a single row with
                        ' blank ledger and amounts.
                        Dim intc As Integer = 0

                        ' Unlike the two lists after it, this loop has no handler of its own. An
                        ' exception here escapes to the ledger-level handler and ends this
                        ' ledger's voucher loop.
                        For Each File1 As XmlNode In FileList1

                            If intc = 0 Then
                                Dim LN As String = ""
                                Dim LA As String = ""

                                ' If LEDGERNAME is missing, the amount is not read either, and the
                                ' row gets an empty ledger and an empty credit cell. If only
                                ' AMOUNT is missing, the name is still recorded and counted.
                                Try
                                    LN = File1.SelectSingleNode("LEDGERNAME").InnerText
                                    ' LedgerNameContainsGST begins each voucher as Nothing, and
                                    ' VB's & treats Nothing as an empty string. The first name
                                    ' "Bank" therefore yields "Bank , " without an error.
                                    LedgerNameContainsGST += LN & " , "
                                    LedgerNameContainsGST_Count += 1
                                    LA = File1.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try


                                DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(1).Value = LN
                                ' A minus sign sends the amount to debit (column 4); anything else
                                ' goes to credit (column 5), so a missing amount lands as an empty
                                ' credit. With "=", only the text between the first and second "="
                                ' is kept, so "x=-₹ 250.00" gives "250.00". Any symbol or sign
                                ' left behind is stripped in the pass after the voucher loops.
                                If LA.Contains("-") Then
                                    If LA.Contains("=") Then
                                        Dim split1 As String()
                                        split1 = LA.Split("=")

                                        Dim LA1 As String = split1(1)
                                        ' Only the exact text "-₹ " is removed, so "-₹ 250.00"
                                        ' after the "=" gives "250.00". Other forms keep their
                                        ' sign or symbol until the digits-only pass after all
                                        ' ledgers.
                                        Dim LA2 As String = LA1.Replace("-₹ ", "")



                                        DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(4).Value = LA2
                                    Else
                                        ' Without "=", every "-" is removed, so "-1500.00" goes to
                                        ' the debit column as "1500.00".
                                        DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(4).Value = LA.Replace("-", "")
                                    End If
                                Else
                                    If LA.Contains("=") Then
                                        Dim split1 As String()
                                        split1 = LA.Split("=")

                                        Dim LA1 As String = split1(1)
                                        ' The credit form removes " ₹ " only with its leading
                                        ' space. A symbol without that space stays until the
                                        ' digits-only pass below.
                                        Dim LA2 As String = LA1.Replace(" ₹ ", "")


                                        DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(5).Value = LA2
                                    Else
                                        ' A plain amount with no "-" and no "=" goes to credit
                                        ' unchanged, so "1500.00" stays "1500.00". An empty LA
                                        ' from a missing AMOUNT gives an empty credit cell.
                                        DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(5).Value = LA
                                    End If
                                End If

                            Else
                                Try
                                    DGV_ForLS2.Refresh()
                                    DGV_ForLS2.ColumnCount = 8
                                Catch ex As Exception

                                End Try


                                ' Each later entry gets its own row repeating the voucher's date,
                                ' type, number and party, but not its narration.
                                DGV_ForLS2.Rows.Add()
                                DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(0).Value = vdate
                                DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(2).Value = vt
                                DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(3).Value = vno
                                DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(6).Value = cno
                                Dim LN As String = ""
                                Dim LA As String = ""
                                Try
                                    LN = File1.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerNameContainsGST += LN & " , "
                                    LedgerNameContainsGST_Count += 1
                                    LA = File1.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try


                                DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(1).Value = LN
                                If LA.Contains("-") Then
                                    If LA.Contains("=") Then
                                        Dim split1 As String()
                                        split1 = LA.Split("=")

                                        Dim LA1 As String = split1(1)
                                        Dim LA2 As String = LA1.Replace("-₹ ", "")


                                        DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(4).Value = LA2
                                    Else
                                        DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(4).Value = LA.Replace("-", "")
                                    End If
                                Else
                                    If LA.Contains("=") Then
                                        Dim split1 As String()
                                        split1 = LA.Split("=")

                                        Dim LA1 As String = split1(1)
                                        Dim LA2 As String = LA1.Replace(" ₹ ", "")


                                        DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(5).Value = LA2
                                    Else
                                        DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(5).Value = LA
                                    End If
                                End If
                            End If
                            ' intc grows after every entry, even when LEDGERNAME was missing. A
                            ' nameless first entry therefore still uses up the voucher's first
                            ' row, and the next entry starts a new one.
                            intc += 1
                        Next

                        '///////////////////////  LEDGERNAME ////////////////////////


                        '////////////////// SECOND LEDGER LOOP ///////////////////////////
                        Try
                            ' Same row rules as the first list. intc carries on from it, so this
                            ' list's first entry adds a new row whenever the first list had any.
                            Dim FileList2 As XmlNodeList = Group.SelectNodes("ALLLEDGERENTRIES.LIST")

                            ' This loop sits inside its own Try, so a failure here skips only the
                            ' rest of this list; the inventory allocations below are still read.
                            For Each File2 As XmlNode In FileList2

                                ' intc is 0 here only when LEDGERENTRIES.LIST had no entries, so
                                ' this list's first entry then fills the voucher's first row.
                                If intc = 0 Then
                                    Dim LN As String = ""
                                    Dim LA As String = ""
                                    Try
                                        LN = File2.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNameContainsGST += LN & " , "
                                        LedgerNameContainsGST_Count += 1
                                        LA = File2.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try


                                    DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(1).Value = LN
                                    If LA.Contains("-") Then
                                        If LA.Contains("=") Then
                                            Dim split1 As String()
                                            split1 = LA.Split("=")

                                            Dim LA1 As String = split1(1)
                                            Dim LA2 As String = LA1.Replace("-₹ ", "")

                                            DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(4).Value = LA2
                                        Else
                                            DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(4).Value = LA.Replace("-", "")
                                        End If
                                    Else
                                        If LA.Contains("=") Then
                                            Dim split1 As String()
                                            split1 = LA.Split("=")

                                            Dim LA1 As String = split1(1)
                                            Dim LA2 As String = LA1.Replace(" ₹ ", "")

                                            DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(5).Value = LA2
                                        Else
                                            DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(5).Value = LA
                                        End If
                                    End If

                                Else
                                    Try
                                        DGV_ForLS2.Refresh()
                                        DGV_ForLS2.ColumnCount = 8
                                    Catch ex As Exception

                                    End Try

                                    DGV_ForLS2.Rows.Add()
                                    DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(0).Value = vdate
                                    DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(2).Value = vt
                                    DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(3).Value = vno
                                    DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(6).Value = cno
                                    Dim LN As String = ""
                                    Dim LA As String = ""


                                    Try
                                        LN = File2.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNameContainsGST += LN & " , "
                                        LedgerNameContainsGST_Count += 1
                                        LA = File2.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try


                                    DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(1).Value = LN
                                    If LA.Contains("-") Then
                                        If LA.Contains("=") Then
                                            Dim split1 As String()
                                            split1 = LA.Split("=")

                                            Dim LA1 As String = split1(1)
                                            Dim LA2 As String = LA1.Replace("-₹ ", "")


                                            DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(4).Value = LA2
                                        Else
                                            DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(4).Value = LA.Replace("-", "")
                                        End If
                                    Else
                                        If LA.Contains("=") Then
                                            Dim split1 As String()
                                            split1 = LA.Split("=")

                                            Dim LA1 As String = split1(1)
                                            Dim LA2 As String = LA1.Replace(" ₹ ", "")


                                            DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(5).Value = LA2
                                        Else
                                            DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(5).Value = LA
                                        End If
                                    End If
                                End If
                                intc += 1
                            Next
                        Catch ex As Exception

                        End Try
                        '////////////////// SECOND LEDGER LOOP ///////////////////////////

                        '//////////////// GST LOOP ////////////////////
                        Try
                            ' Accounting allocations under inventory entries follow the same rules
                            ' and continue the same intc count.
                            Dim FileList4 As XmlNodeList = Group.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                            ' The two-step path collects the accounting allocations of every
                            ' inventory entry in document order. Two items with one allocation
                            ' each give two entries here, and two rows unless intc was still 0.
                            For Each File4 As XmlNode In FileList4

                                ' intc is 0 here only when neither ledger list had an entry. The
                                ' first allocation then fills the voucher's first row instead of
                                ' adding one.
                                If intc = 0 Then
                                    Dim LN As String = ""
                                    Dim LA As String = ""
                                    Try
                                        LN = File4.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNameContainsGST += LN & " , "
                                        LedgerNameContainsGST_Count += 1
                                        LA = File4.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try


                                    DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(1).Value = LN
                                    If LA.Contains("-") Then
                                        If LA.Contains("=") Then
                                            Dim split1 As String()
                                            split1 = LA.Split("=")

                                            Dim LA1 As String = split1(1)
                                            Dim LA2 As String = LA1.Replace("-₹ ", "")


                                            DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(4).Value = LA2
                                        Else
                                            DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(4).Value = LA.Replace("-", "")
                                        End If
                                    Else
                                        If LA.Contains("=") Then
                                            Dim split1 As String()
                                            split1 = LA.Split("=")

                                            Dim LA1 As String = split1(1)
                                            Dim LA2 As String = LA1.Replace(" ₹ ", "")


                                            DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(5).Value = LA2
                                        Else
                                            DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(5).Value = LA
                                        End If
                                    End If
                                Else

                                    Try
                                        DGV_ForLS2.Refresh()
                                        DGV_ForLS2.ColumnCount = 8
                                    Catch ex As Exception

                                    End Try

                                    DGV_ForLS2.Rows.Add()
                                    DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(0).Value = vdate
                                    DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(2).Value = vt
                                    DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(3).Value = vno
                                    DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(6).Value = cno
                                    Dim LN As String = ""
                                    Dim LA As String = ""

                                    Try
                                        LN = File4.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNameContainsGST += LN & " , "
                                        LedgerNameContainsGST_Count += 1
                                        LA = File4.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try


                                    DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(1).Value = LN
                                    If LA.Contains("-") Then
                                        If LA.Contains("=") Then
                                            Dim split1 As String()
                                            split1 = LA.Split("=")

                                            Dim LA1 As String = split1(1)
                                            Dim LA2 As String = LA1.Replace("-₹ ", "")


                                            DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(4).Value = LA2
                                        Else
                                            DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(4).Value = LA.Replace("-", "")
                                        End If
                                    Else
                                        If LA.Contains("=") Then
                                            Dim split1 As String()
                                            split1 = LA.Split("=")

                                            Dim LA1 As String = split1(1)
                                            Dim LA2 As String = LA1.Replace(" ₹ ", "")


                                            DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(5).Value = LA2
                                        Else
                                            DGV_ForLS2.Rows(DGV_ForLS2.RowCount - 1).Cells(5).Value = LA
                                        End If
                                    End If
                                End If
                                intc += 1

                            Next
                        Catch ex As Exception

                        End Try
                        '//////////////// GST LOOP ////////////////////


                    Next
                Catch ex As Exception

                End Try
            Next

            ' Runs once over the rows of all ledgers. Debit cells first lose "-", then both
            ' columns keep only digits and "."; "₹ 1,234.50" becomes "1234.50", thousands
            ' separators included. The For Each walks the original string, and each Replace drops
            ' every copy of that character at once.
            Try
                ' Rows.Count covers the rows of every ledger, so this pass runs once for the whole
                ' grid, after all requests are done.
                For r As Integer = 0 To DGV_ForLS2.Rows.Count - 1
                    If DGV_ForLS2.Rows(r).Cells(4).Value IsNot Nothing Then
                        ' Debit cells come only from amounts that held a minus sign. That sign is
                        ' removed here before the digits-and-dots filter.
                        DGV_ForLS2.Rows(r).Cells(4).Value = DGV_ForLS2.Rows(r).Cells(4).Value.ToString().Replace("-", "")

                        ' The cell value is an Object. Assigning it to a String relies on VB's
                        ' implicit conversion, which the late-bound calls in this method also
                        ' need.
                        Dim strDebit As String = DGV_ForLS2.Rows(r).Cells(4).Value

                        ' In VB an empty string also compares equal to Nothing, so an empty cell
                        ' skips the character loop and is written back as it was.
                        If strDebit <> Nothing Then
                            For Each c As Char In strDebit
                                Select Case c
                                    Case "0"c To "9"c, "."c
                                    Case Else
                                        strDebit = strDebit.Replace(c, String.Empty)
                                End Select
                            Next
                        End If

                        ' The filtered text goes back as a string, so the grid still holds text.
                        ' Numbers appear only when Excel reads the pasted text.
                        DGV_ForLS2.Rows(r).Cells(4).Value = strDebit
                    End If

                    ' Credit cells come only from amounts without "-", so no sign removal is
                    ' needed before the same digits-and-dots filter.
                    If DGV_ForLS2.Rows(r).Cells(5).Value IsNot Nothing Then
                        ' strDebit here holds the credit text; the name is reused from the debit
                        ' block.
                        Dim strDebit As String = DGV_ForLS2.Rows(r).Cells(5).Value

                        If strDebit <> Nothing Then
                            For Each c As Char In strDebit
                                Select Case c
                                    Case "0"c To "9"c, "."c
                                    Case Else
                                        strDebit = strDebit.Replace(c, String.Empty)
                                End Select
                            Next
                        End If

                        DGV_ForLS2.Rows(r).Cells(5).Value = strDebit
                    End If
                Next
            Catch ex As Exception

            End Try

            ' These alignments apply only to the form's grid. The sheet's own alignment is set
            ' separately after the paste.
            DGV_ForLS2.Columns(4).DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
            DGV_ForLS2.Columns(5).DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight

            '==========================From Here GridBase Code =============================================
            GFName = "DayBook_Extract"

            ' With no rows, the sheet gets only "No Records Found" and the method returns here.
            ' EmpRow, CheckRecordsAvailableOrNot, the "Sheet1" deletion and the test_Db.XML
            ' cleanup are all skipped.
            If DGV_ForLS2.RowCount = 0 Then
                ' With no rows there is nothing left to read, so the bar is ended before the empty
                ' sheet is made.
                EndProgressBar()

                ' The second argument of Worksheets.Add is After, so the new sheet goes right
                ' after the active one. It becomes the active sheet that every ActiveSheet call
                ' below works on.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Missing.Value, Missing.Value)
                ' The base name goes through ListOfSheetNames, and the result is prefixed "Vch_"
                ' to name the sheet.
                Dim sheetName As String = "Advances4Suppliers"
                Try
                    ' If the rename fails, for example on a duplicate name or one over Excel's
                    ' 31-character limit, the error is ignored and the sheet keeps its default
                    ' name.
                    SheetFileName = ListOfSheetNames(sheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                Catch

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Plain text that does not start with "=" is stored through FormulaR1C1 as a
                ' constant, not as a formula.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                ' Set the bold property of the selected cell to true.
                Globals.ThisAddIn.Application.Selection.Font.Bold = True

                ' Autofit to display all data.
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                Exit Sub

            Else

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Missing.Value, Missing.Value)
                ' The sheet is named as in the empty case. The base name goes through
                ' ListOfSheetNames and gets the "Vch_" prefix, and a failed rename is ignored.
                Dim sheetName As String = "Advances4Suppliers"
                Try
                    SheetFileName = ListOfSheetNames(sheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                Catch

                End Try
                Try
                    ' Delimiters runs before anything is written to the new sheet. A failure in it
                    ' is ignored and the export goes on.
                    Delimiters()
                Catch ex As Exception

                End Try

                ' Headers go in row 1 and the data is pasted from A3, so row 2 stays empty.
                For col As Integer = 0 To DGV_ForLS2.Columns.Count - 1
                    ' There is one header per grid column, so sheet columns A to H match grid
                    ' columns 0 to 7 in the order set by ColumnCount.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1) = DGV_ForLS2.Columns(col).HeaderText.ToString()
                Next col

                Dim excellSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim oMissing As Object = System.Reflection.Missing.Value

                Dim excelSheet As Object = excellSheet
                ' excellSheet and excelSheet refer to the same sheet. cell is A1, used only to
                ' bold row 1 before the data arrives.
                Dim cell As Object = excelSheet.Range("A1", oMissing)

                cell.EntireRow.Font.Bold = True

                ' Headers were already written to row 1, so the copy leaves them out. Setting the
                ' clipboard replaces whatever text the user had on it.
                DGV_ForLS2.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                ' SelectAll marks every cell, so GetClipboardContent returns the whole grid as
                ' tab-separated text, one line per row.
                DGV_ForLS2.SelectAll()

                ' TryCast gives Nothing if the content holds no Unicode text. Clipboard.SetText
                ' rejects Nothing or an empty string with an exception, which the outer handler
                ' then reports.
                Dim data As String = TryCast(DGV_ForLS2.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                System.Windows.Forms.Clipboard.SetText(data, TextDataFormat.UnicodeText)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select
                ' Pasting tab-separated text at A3 lets Excel split each line across columns A to
                ' H and interpret each cell's text. Digit-only amounts therefore become numbers
                ' that the Comma style below can format.
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                ' releasing the sheet
                excelSheet = Nothing

                ' excelSheet is cleared first, then releaseObject1 is given excellSheet, which
                ' still points at the sheet. Later calls reach the sheet again through
                ' ActiveSheet, not through these variables.
                releaseObject1(excellSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' UsedRange runs from A1 to the last pasted cell, so the header, the empty row 2
                ' and every data cell get top and left alignment here.
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' FreezePanes freezes the rows above the active cell, so selecting row 2 keeps the
                ' header row in view.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' AutoFit runs first, so this only caps columns wider than 80 and wraps their
                ' text; narrower columns keep their fitted width.
                For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    ' Each column is selected so its width can be read and set through Selection.
                    ' After the check, the selection returns to that column's header cell.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
                Next

                Try
                    ' These whole-column settings override the left alignment set on the used
                    ' range and column A above, header row included. A and D to F go right; the
                    ' rest go left.
                    Globals.ThisAddIn.Application.Cells(1, 1).EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight


                    Globals.ThisAddIn.Application.Cells(1, 2).EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    Globals.ThisAddIn.Application.Cells(1, 3).EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.Cells(1, 7).EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    Globals.ThisAddIn.Application.Cells(1, 8).EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    Globals.ThisAddIn.Application.Cells(1, 1).select()

                Catch ex As Exception
                End Try

                Try
                    ' E and F hold debit and credit, grid columns 4 and 5.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                    ' Comma is Excel's built-in number style with thousands separators. It changes
                    ' only how numeric cells are shown, not their values, and leaves text cells as
                    ' they are.
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                ' The bar is ended here, before the cleanup and the final helpers run.
                EndProgressBar()

                Try
                    ' The fallback parse file is removed only here, on a run that produced rows.
                    If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                        File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End If
                Catch ex As Exception
                End Try

                ' FreezeHeaderRow has no handler of its own, so an exception from it reaches the
                ' outer handler and skips HormoniseColName. HormoniseColName's own errors are
                ' ignored.
                FreezeHeaderRow()
                Try
                    HormoniseColName()
                Catch ex As Exception
                End Try
            End If

        Catch ex As Exception
            ' This is the only place both settings are turned back on. A failure above skips the
            ' remaining sheet steps; it is reported and the method ends here.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
            ' Only the exception text is shown. A sheet already added and pasted stays in the
            ' workbook, because nothing here removes it.
            MessageBox.Show("Error in extracting the results: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        Try
            ' This is reached only when rows were written, because the empty case and the error
            ' handler both return earlier. Any failure in EmpRow is ignored.
            EmpRow()
        Catch ex As Exception

        End Try

        Try
            ' Column H holds the narration. Its fixed width of 50 with wrapping replaces the 80
            ' cap applied above.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Select
            Globals.ThisAddIn.Application.Selection.ColumnWidth = 50
            With Globals.ThisAddIn.Application.Selection
                .WrapText = True
                ' These settings give column H horizontal text with no indent, shrinking or
                ' merging, so wrapping acts on plain single cells at the width of 50.
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With
            ' A1 is the top-left header cell, so AutoFilter works from the header row outward.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' AutoFilter with no arguments toggles filtering on the region around A1; on a new
            ' sheet it turns it on.
            Globals.ThisAddIn.Application.Selection.AutoFilter
        Catch ex As Exception

        End Try


        Try
            ' Runs after the sheet is filled, formatted and filtered; its errors are ignored and
            ' the final steps still run.
            CheckRecordsAvailableOrNot()
        Catch ex As Exception

        End Try
        EndProgressBar()
        Try
            ' Alerts are switched off again right before the delete, so its confirmation stays
            ' hidden even if a helper above changed the setting.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' Any sheet named "Sheet1" in the active workbook is deleted without a prompt, because
            ' alerts are off. If there is none, the error is ignored.
            Globals.ThisAddIn.Application.Sheets("Sheet1").Delete
        Catch ex As Exception
        End Try
        ' The column-wide alignments above also reach row 1, so the header row is centred and
        ' bolded again last.
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
        With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow
            .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        End With
        With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1)
            .EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        End With
        With Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font
            .bold = True
        End With
    End Sub

End Class
