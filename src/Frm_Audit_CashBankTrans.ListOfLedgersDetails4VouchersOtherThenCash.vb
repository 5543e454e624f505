' Pulls the vouchers of each ledger checked in Chk_ListOfLedgers through an XML request, lays out
' one DGV_CashDetails row per ledger entry, drops each voucher that involves a ledger whose name
' contains "cash", and writes what remains to a new worksheet. For each ledger, the name is
' escaped and placed in the class field RequestXML, then sent by Response_TallyRequest. The reply
' is repaired and stripped of line-break and quote entities before parsing. The grid is the
' staging area: it is emptied first, filled across all ledgers, reduced to bare numbers in its
' amount columns, then copied to the sheet through the system clipboard.
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop

Partial Public Class Frm_Audit_CashBankTrans


    ''' <summary>
    ''' Runs in one pass on the calling thread. All ledgers are fetched and parsed into the grid
    ''' first, and only then is a worksheet created, so nothing reaches the workbook until every
    ''' checked ledger has been tried.
    ''' </summary>
    Private Sub ListOfLedgersDetails4VouchersOtherThenCash()
        ' Redraw and alert prompts are off from here, so the sheet adding, renaming and clearing
        ' below happen without visible flicker or confirmation dialogs.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' Any exception from SelectAll is ignored, so the loop below still runs over whatever
            ' items are checked at that moment.
            SelectAll(Chk_ListOfLedgers)
        Catch ex As Exception
        End Try
        ' r2 is used only in the final pass that reduces column 4 to digits and dots.
        Dim r2 As String
        ' The data source is cleared before Rows.Clear because a bound DataGridView does not allow
        ' its rows to be cleared directly; once unbound, the grid accepts the Rows.Add calls used
        ' below.
        DGV_CashDetails.DataSource = Nothing
        DGV_CashDetails.Rows.Clear()
        Try
            ' StartProgressBar1 is called once here, while EndProgressBar is called after every
            ' ledger's request and again on each way out.
            StartProgressBar1()

            ' str4 carries one ledger's response text through letter repair, entity stripping and
            ' parsing; it is reset before every request.
            Dim str4 As String = Nothing
            ' RequestXML is a class field, not a local. Response_TallyRequest takes no argument
            ' and is called right after RequestXML is set for each ledger.
            RequestXML = Nothing
            ' Unread collects the checked item text of each ledger whose response could not be
            ' parsed or laid out, one per line, for a single message after the loop.
            Dim Unread As String = ""

            ' Ledger is a class field, so after the loop it still holds the escaped form of the
            ' last checked name.
            For Each itemChecked In Chk_ListOfLedgers.CheckedItems
                ' itemChecked.ToString is the name as displayed in the list; from here on Ledger
                ' is rewritten for the request and no longer matches that text.
                Ledger = itemChecked.ToString
                ' Each check below runs in turn, so every listed character found is rewritten:
                ' "A & Ô" becomes "A &amp; &#212;".
                If Ledger.Contains("&") Then
                    Try
                        ' Ampersands are escaped first because every later replacement inserts its
                        ' own "&". Done afterwards, "<" would end up as "&amp;lt;" instead of
                        ' "&lt;".
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try
                End If
                ' Angle brackets are escaped unconditionally so the name cannot open or close a
                ' tag inside CHILDOF; "A<B" goes out as "A&lt;B".
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                If Ledger.Contains(Chr(34)) Then
                    Try
                        ' Double quotes are dropped, not escaped, because the name is sent wrapped
                        ' in Chr(34) inside CHILDOF. 'Say "Hi" Ltd' goes out as 'Say Hi Ltd', so
                        ' the requested name differs from the stored one.
                        Ledger = Ledger.Replace(Chr(34), "")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Â") Then
                    Try
                        ' Accented letters are sent as decimal character references, e.g. "Â" is
                        ' code point 194 and goes out as "&#194;". Only the circumflexed letters
                        ' listed here are covered; any other non-ASCII character is sent
                        ' unchanged.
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
                        ' Ẑ and ẑ lie above the Latin-1 block, so their references are four digits
                        ' long.
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception

                    End Try
                End If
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
                    If Rb_TallyGateway.Checked = True Then
                        ' The request asks for a collection of type VOUCHERS:LEDGER under the
                        ' quoted ledger name, limited to 01/04 of gReMinVal through 31/03 of
                        ' gReMaxVal, and fetches the fields listed in FETCH. Chr(34) puts literal
                        ' quote marks around both date values and the name.
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST>" _
                              & "<TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC>" _
                              & "<STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" _
                              & "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "01/04/" & gReMinVal & Chr(34) & "</SVFROMDATE><SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "31/03/" & gReMaxVal & Chr(34) & "</SVTODATE></STATICVARIABLES>" _
                              & "<TDL><TDLMESSAGE><COLLECTION NAME=" & Chr(34) & "Vouchers of Party" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & ">" _
                              & "<TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>" & Chr(34) & Ledger & Chr(34) & "</CHILDOF>" _
                              & "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" _
                              & "</COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ElseIf Rb_Custom.Checked = True Then
                        ' Identical to the text built above for Rb_TallyGateway.
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST>" _
                             & "<TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC>" _
                             & "<STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" _
                             & "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "01/04/" & gReMinVal & Chr(34) & "</SVFROMDATE><SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "31/03/" & gReMaxVal & Chr(34) & "</SVTODATE></STATICVARIABLES>" _
                             & "<TDL><TDLMESSAGE><COLLECTION NAME=" & Chr(34) & "Vouchers of Party" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & ">" _
                             & "<TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>" & Chr(34) & Ledger & Chr(34) & "</CHILDOF>" _
                             & "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" _
                             & "</COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If

                    str4 = Nothing
                    ' A failure inside Response_TallyRequest, or anywhere else in this Try outside
                    ' the inner handlers, lands in the Catch below, which stops the whole run
                    ' rather than skipping this ledger.
                    str4 = Response_TallyRequest()

                    Try
                        ' The response is repaired one letter at a time. The first reference found
                        ' in this ElseIf order picks a single letter, and every "?" and U+FFFD
                        ' replacement character anywhere in str4 becomes that letter. For a name
                        ' holding both "Ô" and "â", every such mark becomes "Ô", because its check
                        ' comes first.
                        If Ledger.Contains("&#194;") Then
                            Try
                                str4 = str4.Replace("?", "Â")
                            Catch ex As Exception

                            End Try
                            Try
                                str4 = str4.Replace("�", "Â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                str4 = str4.Replace("?", "Ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                str4 = str4.Replace("�", "Ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                str4 = str4.Replace("?", "Ê")
                            Catch ex As Exception

                            End Try
                            Try
                                str4 = str4.Replace("�", "Ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                str4 = str4.Replace("?", "Ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                str4 = str4.Replace("�", "Ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                str4 = str4.Replace("?", "Ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                str4 = str4.Replace("�", "Ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                str4 = str4.Replace("?", "Î")
                            Catch ex As Exception

                            End Try
                            Try
                                str4 = str4.Replace("�", "Î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                str4 = str4.Replace("?", "Ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                str4 = str4.Replace("�", "Ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                str4 = str4.Replace("?", "Ô")
                            Catch ex As Exception

                            End Try
                            Try
                                str4 = str4.Replace("�", "Ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                str4 = str4.Replace("?", "Ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                str4 = str4.Replace("�", "Ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                str4 = str4.Replace("?", "Û")
                            Catch ex As Exception

                            End Try
                            Try
                                str4 = str4.Replace("�", "Û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                str4 = str4.Replace("?", "Ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                str4 = str4.Replace("�", "Ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                str4 = str4.Replace("?", "Ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                str4 = str4.Replace("�", "Ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                str4 = str4.Replace("?", "Ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                str4 = str4.Replace("�", "Ẑ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                str4 = str4.Replace("?", "â")
                            Catch ex As Exception

                            End Try
                            Try
                                str4 = str4.Replace("�", "â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                str4 = str4.Replace("?", "ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                str4 = str4.Replace("�", "ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                str4 = str4.Replace("?", "ê")
                            Catch ex As Exception

                            End Try
                            Try
                                str4 = str4.Replace("�", "ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                str4 = str4.Replace("?", "ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                str4 = str4.Replace("�", "ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                str4 = str4.Replace("?", "ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                str4 = str4.Replace("�", "ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                str4 = str4.Replace("?", "î")
                            Catch ex As Exception

                            End Try
                            Try
                                str4 = str4.Replace("�", "î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                str4 = str4.Replace("?", "ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                str4 = str4.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                str4 = str4.Replace("?", "ô")
                            Catch ex As Exception

                            End Try
                            Try
                                str4 = str4.Replace("�", "ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                str4 = str4.Replace("?", "ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                str4 = str4.Replace("�", "ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                str4 = str4.Replace("?", "û")
                            Catch ex As Exception

                            End Try
                            Try
                                str4 = str4.Replace("�", "û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                str4 = str4.Replace("?", "ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                str4 = str4.Replace("�", "ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                str4 = str4.Replace("?", "ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                str4 = str4.Replace("�", "ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                str4 = str4.Replace("?", "ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                str4 = str4.Replace("�", "ẑ")
                            Catch ex As Exception

                            End Try
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' HttpReplace takes no argument and runs here and again right after this
                        ' block on the success path; any exception it raises is ignored both
                        ' times.
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' A request failure ends the whole method. Later ledgers are not fetched, rows
                    ' already in the grid stay on the form, and no worksheet is written.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                ' EndProgressBar runs once per ledger, after the response arrives and before the
                ' status text changes.
                EndProgressBar()
                ' Ledger still holds the escaped form, so a name containing "&" shows as "&amp;"
                ' in this message.
                WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' For a String, VB's "= Nothing" is also true for "". An empty response therefore
                ' skips this ledger, and the run goes on with the next one.
                If str4 = Nothing Then
                    EndProgressBar()
                    Continue For
                End If
                Try
                    Dim TestString As String = str4

                    ' Line-break references and &quot; entities are stripped before parsing.
                    ' Multi-line narrations collapse, e.g. "Paid&#13;&#10;rent" becomes
                    ' "Paidrent", and quotes inside values disappear.
                    Dim InitialReg As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    ' Stripping works on the raw response text, so it reaches every field and
                    ' attribute, not only the narration.
                    Dim FinalString As String = InitialReg.Replace(TestString, "")
                    str4 = FinalString
                Catch ex As Exception
                End Try
                Try
                    ' Character code 5 is not allowed in an XML 1.0 document, so it is turned into
                    ' a space before loading. Left in, doc.Load would throw and send this ledger
                    ' down the file fallback.
                    str4 = str4.Replace(Chr(5), " ")
                Catch ex As Exception
                End Try
                Try
                    Dim doc As New Xml.XmlDocument()
                    Try
                        ' Parsing goes straight from the string; only a parse failure goes through
                        ' GetNewXMLFile and the file on disk.
                        doc.Load(New System.IO.StringReader(str4))

                    Catch ex As Exception
                        ' The fallback parses test_Db.XML under pfFolderPath, so
                        ' GetNewXMLFile(str4) has to leave its output at that path. The file is
                        ' deleted only near the end of a run that gets that far. If this load
                        ' fails too, the ledger is named in one message after the loop.
                        Call GetNewXMLFile(str4)
                        doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    ' The XPath is absolute, so it matches from the document root whichever node
                    ' SelectNodes is called on; VOUCHER elements placed anywhere else are not
                    ' read.
                    Dim nodes As Xml.XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    For Each node As Xml.XmlNode In nodes
                        ' voucherIdx counts the grid rows this voucher adds, including the first
                        ' row, which is added even when the voucher has no entries. The cash check
                        ' uses it to remove exactly those rows.
                        Dim voucherIdx As Integer = 0
                        ' AList gathers the lowercased ledger name of every entry in this voucher,
                        ' across all three entry lists, for the cash check at the end.
                        Dim AList As New System.Collections.ArrayList
                        Dim Vchdate As String = ""
                        Dim VchTypeName As String = ""
                        Dim VchNumber As String = ""
                        Dim BookDate As String = Nothing
                        Try
                            ' A missing DATE throws here before the other two lines run, so the
                            ' type and number stay blank too; a missing VOUCHERTYPENAME leaves
                            ' only the number blank.
                            Vchdate = node.SelectSingleNode("DATE").InnerText
                            VchTypeName = node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            VchNumber = node.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception

                        End Try
                        Try
                            ' An empty date (no DATE element) is skipped. A DATE shorter than eight
                            ' characters makes Substring throw here and again in the Catch. That
                            ' second exception leaves the voucher loop, skipping the rest of this
                            ' ledger's vouchers.
                            If Vchdate IsNot Nothing AndAlso Vchdate <> "" Then
                                ' DATE is read as eight digits in the form YYYYMMDD: positions 6-7
                                ' give the day, 4-5 the month and 0-3 the year. The CDate result
                                ' is overwritten at once, and the Catch builds the same text, so
                                ' either way BookDate ends as the day, getMonthName of the month
                                ' digits, and the year.
                                BookDate = CDate(Vchdate.Substring(6, 2) & "/" & Vchdate.Substring(4, 2) & "/" & Vchdate.Substring(0, 4))
                                BookDate = Vchdate.Substring(6, 2) & " " & getMonthName(Vchdate.Substring(4, 2)) & " " & Vchdate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            BookDate = Vchdate.Substring(6, 2) & " " & getMonthName(Vchdate.Substring(4, 2)) & " " & Vchdate.Substring(0, 4)
                        End Try
                        Try
                            DGV_CashDetails.Refresh()
                            ' Setting ColumnCount to 6 on each row keeps the grid at six unbound
                            ' columns: 0 date, 1 ledger name, 2 voucher type, 3 voucher number, 4
                            ' amounts that contained a minus sign, and 5 all other amounts.
                            DGV_CashDetails.ColumnCount = 6
                        Catch ex As Exception
                        End Try
                        ' This first row carries the voucher's date, type and number. The first
                        ' entry found in any of the three lists fills its name and amount cells
                        ' instead of adding a new row.
                        DGV_CashDetails.Rows.Add()
                        voucherIdx = voucherIdx + 1
                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = BookDate
                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = VchTypeName
                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = VchNumber

                        Dim Lnodes As Xml.XmlNodeList = node.SelectNodes("LEDGERENTRIES.LIST")
                        ' vIndex is shared by the three entry loops, so only one entry of the
                        ' whole voucher reuses the first row. A voucher with two
                        ' LEDGERENTRIES.LIST items and one ALLLEDGERENTRIES.LIST item gives three
                        ' rows, and voucherIdx ends at 3.
                        Dim vIndex As Integer = 0
                        For Each Lnode As Xml.XmlNode In Lnodes
                            If vIndex = 0 Then
                                Dim LedgerName As String = ""
                                Dim amount As String = ""
                                Try
                                    ' If LEDGERNAME is missing, the name stays blank and nothing
                                    ' is added to AList. If only AMOUNT is missing, the amount
                                    ' stays "" and lands in column 5.
                                    LedgerName = Lnode.SelectSingleNode("LEDGERNAME").InnerText
                                    AList.Add(LCase(LedgerName))
                                    amount = Lnode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = LedgerName
                                ' The sign picks the column: "-1500.00" goes to column 4 as
                                ' "1500.00", while "1500.00" goes to column 5 unchanged.
                                If amount.Contains("-") Then
                                    If amount.Contains("=") Then
                                        ' For text containing "=", only the part between the first
                                        ' and second "=" is kept. "-5 @ 2 = -₹ 10.00" splits into
                                        ' "-5 @ 2 " and " -₹ 10.00"; removing "-₹ " leaves "
                                        ' 10.00", and the digit filter after the loop drops the
                                        ' space.
                                        Dim substr() As String = amount.Split("=")
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = substr(1).Replace("-₹ ", "")
                                    Else
                                        ' Without "=", every minus sign in the text is removed,
                                        ' not only a leading one.
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = amount.Replace("-", "")
                                    End If
                                Else
                                    If amount.Contains("=") Then
                                        Dim substr() As String = amount.Split("=")
                                        ' Here the positive form " ₹ " is removed: "5 @ 2 = ₹
                                        ' 10.00" keeps " ₹ 10.00" after the split and becomes
                                        ' "10.00".
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = substr(1).Replace(" ₹ ", "")
                                    Else
                                        ' Positive amounts without "=" are stored untouched; the
                                        ' final pass later strips everything except digits and
                                        ' dots.
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = amount
                                    End If
                                End If
                            Else
                                ' Every entry after the first gets its own row, repeating the
                                ' voucher's date, type and number so that every row carries them.
                                Try
                                    DGV_CashDetails.Refresh()
                                    DGV_CashDetails.ColumnCount = 6
                                Catch ex As Exception
                                End Try
                                DGV_CashDetails.Rows.Add()
                                voucherIdx = voucherIdx + 1
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = BookDate
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = VchTypeName
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = VchNumber
                                Dim LedgerName As String = ""
                                Dim amount As String = ""
                                Try
                                    LedgerName = Lnode.SelectSingleNode("LEDGERNAME").InnerText
                                    AList.Add(LCase(LedgerName))
                                    amount = Lnode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = LedgerName
                                If amount.Contains("-") Then
                                    If amount.Contains("=") Then
                                        Dim substr() As String = amount.Split("=")
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = substr(1).Replace("-₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = amount.Replace("-", "")
                                    End If
                                Else
                                    If amount.Contains("=") Then
                                        Dim substr() As String = amount.Split("=")
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = substr(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = amount
                                    End If
                                End If

                            End If
                            vIndex = vIndex + 1
                        Next
                        Try
                            ' ALLLEDGERENTRIES.LIST uses the same layout. vIndex continues from
                            ' the previous loop, so an entry here reuses the first row only when
                            ' LEDGERENTRIES.LIST had none. An exception ends this list only, not
                            ' the voucher.
                            Dim Lnodes1 As Xml.XmlNodeList = node.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each Lnode As Xml.XmlNode In Lnodes1
                                If vIndex = 0 Then
                                    Dim LedgerName As String = ""
                                    Dim amount As String = ""
                                    Try
                                        LedgerName = Lnode.SelectSingleNode("LEDGERNAME").InnerText
                                        AList.Add(LCase(LedgerName))
                                        amount = Lnode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    ' When this list supplies the voucher's first entry, it fills
                                    ' the row added earlier instead of adding one.
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = LedgerName
                                    If amount.Contains("-") Then
                                        If amount.Contains("=") Then
                                            Dim substr() As String = amount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = substr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = amount.Replace("-", "")
                                        End If
                                    Else
                                        If amount.Contains("=") Then
                                            Dim substr() As String = amount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = substr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = amount
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_CashDetails.Refresh()
                                        DGV_CashDetails.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    DGV_CashDetails.Rows.Add()
                                    voucherIdx = voucherIdx + 1
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = BookDate
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = VchTypeName
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = VchNumber
                                    Dim LedgerName As String = ""
                                    Dim amount As String = ""
                                    Try
                                        LedgerName = Lnode.SelectSingleNode("LEDGERNAME").InnerText
                                        AList.Add(LCase(LedgerName))
                                        amount = Lnode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = LedgerName
                                    If amount.Contains("-") Then
                                        If amount.Contains("=") Then
                                            Dim substr() As String = amount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = substr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = amount.Replace("-", "")
                                        End If
                                    Else
                                        If amount.Contains("=") Then
                                            Dim substr() As String = amount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = substr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = amount
                                        End If
                                    End If

                                End If
                                vIndex = vIndex + 1
                            Next
                        Catch ex As Exception
                        End Try
                        Try
                            ' Ledger allocations nested under inventory entries are laid out the
                            ' same way and count toward the cash check.
                            Dim Lnodes1 As Xml.XmlNodeList = node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each Lnode As Xml.XmlNode In Lnodes1
                                If vIndex = 0 Then
                                    Dim LedgerName As String = ""
                                    Dim amount As String = ""
                                    Try
                                        LedgerName = Lnode.SelectSingleNode("LEDGERNAME").InnerText
                                        AList.Add(LCase(LedgerName))
                                        amount = Lnode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = LedgerName
                                    If amount.Contains("-") Then
                                        If amount.Contains("=") Then
                                            Dim substr() As String = amount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = substr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = amount.Replace("-", "")
                                        End If
                                    Else
                                        If amount.Contains("=") Then
                                            Dim substr() As String = amount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = substr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = amount
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_CashDetails.Refresh()
                                        DGV_CashDetails.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    DGV_CashDetails.Rows.Add()
                                    voucherIdx = voucherIdx + 1
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = BookDate
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = VchTypeName
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = VchNumber
                                    Dim LedgerName As String = ""
                                    Dim amount As String = ""
                                    Try
                                        LedgerName = Lnode.SelectSingleNode("LEDGERNAME").InnerText
                                        AList.Add(LCase(LedgerName))
                                        amount = Lnode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = LedgerName
                                    If amount.Contains("-") Then
                                        If amount.Contains("=") Then
                                            Dim substr() As String = amount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = substr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = amount.Replace("-", "")
                                        End If
                                    Else
                                        If amount.Contains("=") Then
                                            Dim substr() As String = amount.Split("=")
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = substr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = amount
                                        End If
                                    End If

                                End If
                                vIndex = vIndex + 1
                            Next
                        Catch ex As Exception
                        End Try
                        Try
                            ' Names were lowercased when added, so "Petty Cash" and "CASH A/C"
                            ' both match "cash". So does any name containing those letters, such
                            ' as one starting with "Cashew". A match removes the whole voucher.
                            If AList.ToArray.Any(Function(x As Object) x.ToString.Contains("cash")) Then
                                Dim index1 As Integer
                                Dim ToValue As Integer = voucherIdx

                                ' Rows are only ever appended, so this voucher's rows are the last
                                ' voucherIdx rows of the grid, and removing the last row
                                ' voucherIdx times deletes exactly them. For voucherIdx 3, the row
                                ' at Count-1 is removed three times.
                                For index1 = 1 To ToValue
                                    DGV_CashDetails.Rows.RemoveAt(DGV_CashDetails.Rows.Count - 1)
                                Next
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                Catch ex As Exception
                    ' Rows already added for this ledger stay in the grid. Only the original,
                    ' unescaped checked text is recorded.
                    Unread = Unread & vbCrLf & itemChecked.ToString
                End Try
            Next
            ' One message names every ledger that failed, each on its own line.
            If Unread <> "" Then
                MessageBox.Show("Error in reading the Transactions of:" & Unread, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Try
                Dim i As Integer
                ' In this final pass over all rows, column 4 loses any minus sign and column 5 is
                ' taken as is, then both keep only digits and dots. " 1,500.00 Dr" becomes
                ' "1500.00". An empty value stays empty, because "" equals Nothing for a String.
                For i = 0 To DGV_CashDetails.Rows.Count - 1
                    If DGV_CashDetails.Rows(i).Cells(4).Value IsNot Nothing Then
                        DGV_CashDetails.Rows(i).Cells(4).Value = DGV_CashDetails.Rows(i).Cells(4).Value.ToString.Replace("-", "")

                        r2 = DGV_CashDetails.Rows(i).Cells(4).Value
                        If r2 <> Nothing Then
                            ' For Each walks the string as it was when the loop began, while
                            ' Replace removes every copy of the character from r2 at once, so each
                            ' unwanted character is cleared the first time it is seen.
                            For Each c2 As Char In r2
                                Select Case c2
                                    Case "."c, "0"c To "9"c
                                    Case Else
                                        r2 = r2.Replace(c2, String.Empty)
                                End Select
                            Next c2

                        End If
                        DGV_CashDetails.Rows(i).Cells(4).Value = r2

                    End If
                    If DGV_CashDetails.Rows(i).Cells(5).Value IsNot Nothing Then
                        ' Column 5 gets the same digit-and-dot filter without the minus removal,
                        ' since amounts with a minus sign were already routed to column 4.
                        Dim r3 As String = DGV_CashDetails.Rows(i).Cells(5).Value
                        If r3 <> Nothing Then
                            For Each c3 As Char In r3
                                Select Case c3
                                    Case "."c, "0"c To "9"c
                                    Case Else
                                        r3 = r3.Replace(c3, String.Empty)
                                End Select
                            Next c3

                        End If
                        DGV_CashDetails.Rows(i).Cells(5).Value = r3

                    End If
                Next
            Catch ex As Exception
            End Try
            ' Right alignment on the grid affects only the form's display; the sheet's alignment
            ' is set separately below.
            DGV_CashDetails.Columns(4).DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
            DGV_CashDetails.Columns(5).DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
            ' With no rows left, including the case where every voucher was removed by the cash
            ' check, a sheet saying "No Records Found" is added and the method returns. That
            ' return skips the temp file deletion, FreezeHeaderRow, EmpRow and AutoFilter further
            ' down.
            If DGV_CashDetails.RowCount = 0 Then
                EndProgressBar()
                Try
                    ' Worksheets.Add, with Before omitted and After set to the active sheet,
                    ' places the new sheet right after it and makes it active, which is why the
                    ' following lines address ActiveSheet.
                    Dim vObj As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim Ename As String = GFName
                    Try
                        ' The name is "Vch_" plus ListOfSheetNames(GFName). If Excel rejects it,
                        ' for example as a duplicate or as longer than 31 characters, the sheet
                        ' keeps its default name.
                        SheetFileName = ListOfSheetNames(Ename)
                        Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName

                    Catch ex As Exception
                    End Try
                    ' A1:XFD1048576 is the whole sheet grid, so the bold set on Selection below
                    ' applies to every cell, including the message in A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
                Exit Sub
            End If
            ' Sheet creation and naming work the same way as in the empty case above.
            Dim vObj1 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim DName As String = GFName
            Try
                SheetFileName = ListOfSheetNames(DName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception
            End Try
            Try
                ' Delimiters is called after the sheet is created and before any data is written
                ' to it; its exceptions are ignored.
                Delimiters()
            Catch ex As Exception
            End Try
            Dim i_1 As Integer
            For i_1 = 0 To DGV_CashDetails.Columns.Count - 1
                ' Row 1 takes the grid's header texts, column by column.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i_1 + 1) = DGV_CashDetails.Columns.Item(i_1).HeaderText.ToString
            Next
            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            Dim str3 As String
            With xlSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Copying without header text keeps the header row written above from appearing
                ' twice; the grid's Unicode clipboard text is tab-separated, one grid row per
                ' line.
                DGV_CashDetails.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                DGV_CashDetails.SelectAll()
                ' GetClipboardContent covers only selected cells, hence SelectAll first. TryCast
                ' yields Nothing if no Unicode text is available.
                str3 = TryCast(DGV_CashDetails.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

                ' The text is placed on the system clipboard and pasted at A3, leaving row 2
                ' empty; whatever the user had on the clipboard is replaced.
                Clipboard.SetText(str3, TextDataFormat.UnicodeText)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
            End With
            ' releaseObject1 receives the late-bound sheet reference once the paste is done; later
            ' lines reach the sheet again through ActiveSheet.
            releaseObject1(xlSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            ' Every used cell is set to top and left alignment first; later steps realign the
            ' header row and some columns over this.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            ' Selecting row 2 before setting FreezePanes freezes everything above it, which is the
            ' header row.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' Row 1 is centred both ways and bolded after the sheet-wide left alignment, which
            ' would otherwise apply to it.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' Column widths above 80 are capped at 80 with wrapping turned on, so long ledger
            ' names do not stretch the sheet.
            For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next
            Try
                ' Cells(1,4), (1,5) and (1,6) are columns D, E and F, which hold the voucher
                ' number and the two amount columns; column A holds the date. All four are
                ' right-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 1).select

            Catch ex As Exception
            End Try
            Try
                ' E and F are the two amount columns and get the built-in "Comma" cell style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            EndProgressBar()
            Try
                ' The file is deleted here because the fallback parse loads from this path; a run
                ' that ends on an earlier exit leaves it in place.
                If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            ' FreezeHeaderRow runs after FreezePanes above. Only the normal path reaches it, and
            ' its exceptions are not caught here but by the outer Catch.
            FreezeHeaderRow()
            Try
                ' HormoniseColName runs last on the finished sheet; any exception it throws is
                ' ignored.
                HormoniseColName()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
            ' Any unexpected error elsewhere ends the run with a message and restores redraw and
            ' alerts; rows already in the grid remain.
            EndProgressBar()
            MessageBox.Show("Error: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        Try
            ' EmpRow runs after a normal finish or after the outer Catch, but not after the early
            ' Exit Sub paths.
            EmpRow()

        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.Range("A1").Select()
            ' AutoFilter without arguments toggles filtering on the region around A1, so it is
            ' switched on for the new sheet; any exception is ignored.
            Globals.ThisAddIn.Application.Selection.AutoFilter
        Catch ex As Exception

        End Try
    End Sub

End Class
